''' <summary>
''' Lets the user sort an entity's fields into a selected list and a not-selected list, starting
''' from the semicolon-separated string in Value. On load, the form gets the application reference
''' through a plugin and puts the cleaned, de-duplicated entries of Value into ListSelected. It then
''' fills ListNotSelected with the writable fields of the entity type chosen by lFormularMode that
''' Value does not already name. Buttons and double-clicks move the highlighted item between the
''' lists. Value and lFormularMode must be set before the form loads.
''' </summary>
Public Class TargetFieldSelectionForm
    'create new form for selection of new or used fields

    Friend m_ACTOpt As WrapperACTOpt
    Friend m_ACTApp As Act.UI.ActApplication
    Friend Value As String
    Friend sFieldListArray As String()
    Friend lFormularMode As enmRegion

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Stops without filling either list when no application reference was found, since getACTApp
    ''' has then already shown a message and closed the form.
    ''' </summary>
    Private Sub TargetFieldSelectionForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        getACTApp()
        If m_ACTApp Is Nothing Then Exit Sub
        'here we have to populate the listbox with the possible optionsettings
        'like in frmContent
        'Values werden so übergeben:
        'Value = "Kontakt_Firma";True;Kontakt;;12 oder
        'Value = "Kontakt_Firma"
        'check wether value = "Kontakt_Firma;Testfeld"
        'if so, process further

        If Value Is Nothing = False Then
            'if so, split at the sign ; and add the fields accordingly
            sFieldListArray = Value.Split(";"c)
            Dim i As Integer = 0
            ' The array shrinks during this loop, so the bound is re-read on each pass. Each entry
            ' is trimmed and then blanked if an earlier entry matches it ignoring case, so "Firma;
            ' firma;Ort" ends as Firma, Ort.
            While i <= sFieldListArray.Length - 1
                sFieldListArray(i) = sFieldListArray(i).Trim
                'prevent multiple selections of one field
                For c As Integer = 0 To i - 1
                    If sFieldListArray(c).ToLower = sFieldListArray(i).ToLower Then
                        sFieldListArray(i) = ""
                        Exit For
                    End If
                Next
                ' Blank entries, whether duplicates or empty pieces such as the middle of "A;;B",
                ' are removed by shifting the rest left and dropping the last slot. An empty Value
                ' leaves an empty array.
                If sFieldListArray(i) = "" Then
                    For c As Integer = i + 1 To sFieldListArray.Length - 1
                        sFieldListArray(c - 1) = sFieldListArray(c)
                    Next
                    ReDim Preserve sFieldListArray(0 To sFieldListArray.Length - 2)
                    ' Steps back so the increment below lands on the same index again, which now
                    ' holds the element shifted in from the right.
                    i -= 1
                End If
                i += 1
            End While
            ListSelected.Items.AddRange(sFieldListArray)
        End If

        ' Stays Nothing if lFormularMode is none of the three regions handled below.
        Dim oEntityFieldDescriptors As Act.Framework.MutableEntities.MutableEntityFieldDescriptor() = Nothing
        Select Case lFormularMode
            Case enmRegion.Contact : oEntityFieldDescriptors = m_ACTApp.ActFramework.Contacts.GetMutableEntityFieldDescriptors()
            Case enmRegion.Group : oEntityFieldDescriptors = m_ACTApp.ActFramework.Groups.GetMutableEntityFieldDescriptors()
            Case enmRegion.Company : oEntityFieldDescriptors = m_ACTApp.ActFramework.Companies.GetMutableEntityFieldDescriptors()
        End Select

        For Each desc As Act.Framework.MutableEntities.MutableEntityFieldDescriptor In oEntityFieldDescriptors
            ' Only fields that are not read-only and whose type code is in this set are offered.
            If Not desc.IsReadOnly And (desc.ACTFieldType = 0 Or desc.ACTFieldType = 7 _
             Or desc.ACTFieldType = 9 _
             Or desc.ACTFieldType = 8 Or desc.ACTFieldType = 10 Or desc.ACTFieldType = 12 _
             Or desc.ACTFieldType = 11 _
             Or desc.ACTFieldType = 13 Or desc.ACTFieldType = 1 Or desc.ACTFieldType = 16 Or desc.ACTFieldType = 2 _
             Or desc.ACTFieldType = 3 Or desc.ACTFieldType = 5 Or desc.ACTFieldType = 17 _
             Or desc.ACTFieldType = 4 Or desc.ACTFieldType = 6) Then
                Dim bIsSelected As Boolean = False
                ' A field that Value already names is left out of ListNotSelected; the match is
                ' against its internal name, ignoring case, while the list shows the display name.
                If sFieldListArray Is Nothing = False Then
                    For i As Integer = 0 To sFieldListArray.Length - 1
                        If sFieldListArray(i).ToLower = desc.Name.ToLower Then
                            bIsSelected = True : Exit For
                        End If
                    Next
                End If
                If bIsSelected = False Then
                    ListNotSelected.Items.Add(desc.DisplayName)
                End If
            End If
        Next

        RefreshMinSize()
    End Sub

    ''' <summary>
    ''' Searches the loaded plugins for the one with the matching full type name and takes the
    ''' application reference from it. Any exception is shown as a message and leaves m_ACTOpt
    ''' unset.
    ''' </summary>
    Private Sub getACTApp()
        m_ACTApp = Nothing
        Try
            Dim objEnum As IEnumerator
            objEnum = Act.UI.ActApplication.Instance.PluginManager.GetEnumerator()
            If Not objEnum Is Nothing Then
                Do While objEnum.MoveNext()
                    If TypeOf objEnum.Current Is Act.UI.IPlugin Then
                        If objEnum.Current.GetType().FullName.ToString() = "DalraRel.SybeVel6.Plugin.SybeVelManager" Then
                            getACTOpt(objEnum.Current)
                            Exit Do
                        End If
                    End If
                Loop
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
        ' Without that plugin the form shows a message from the resource strings and closes
        ' itself.
        If m_ACTOpt Is Nothing Then
            Dim oRes As clRes = New clRes("locStrings")
            MsgBox(oRes.GetText(clRes.enmResText.ACTOptNichtGefunden))
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Wraps the found plugin object and reads the application reference through the wrapper.
    ''' </summary>
    Private Sub getACTOpt(ByVal obj As Object)
        'create wrapper object
        m_ACTOpt = New WrapperACTOpt
        'fill wrapper
        m_ACTOpt.ACTOpt = (obj)
        m_ACTApp = m_ACTOpt.ACTOpt.ACTApp
    End Sub

    ''' <summary>
    ''' The select button is enabled only while an item is highlighted; an index of -1 means none.
    ''' </summary>
    Private Sub ListNotSelected_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListNotSelected.SelectedIndexChanged
        If ListNotSelected.SelectedIndex > -1 Then
            cmdSelect.Enabled = True
        Else
            cmdSelect.Enabled = False
        End If
    End Sub

    Private Sub ListSelected_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListSelected.SelectedIndexChanged
        If ListSelected.SelectedIndex > -1 Then
            cmdDeselect.Enabled = True
        Else
            cmdDeselect.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Adds the item to the other list before removing it, so the same object moves across. The
    ''' buttons and double-clicks all move items this way.
    ''' </summary>
    Private Sub cmdSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelect.Click
        Dim selObj As Object = ListNotSelected.SelectedItem
        If selObj Is Nothing = False Then
            'select item
            ListSelected.Items.Add(selObj)
            'delete from ListNotSelected
            ListNotSelected.Items.Remove(selObj)
        End If
    End Sub

    Private Sub ListNotSelected_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListNotSelected.DoubleClick
        Dim selObj As Object = ListNotSelected.SelectedItem
        If selObj Is Nothing = False Then
            'select item
            ListSelected.Items.Add(selObj)
            'delete from ListNotSelected
            ListNotSelected.Items.Remove(selObj)
        End If
    End Sub

    Private Sub cmdDeselect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeselect.Click
        Dim selObj As Object = ListSelected.SelectedItem
        If selObj Is Nothing = False Then
            'deselect item
            ListNotSelected.Items.Add(selObj)
            'delete from ListSelected
            ListSelected.Items.Remove(selObj)
        End If
    End Sub

    Private Sub ListSelected_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListSelected.DoubleClick
        Dim selObj As Object = ListSelected.SelectedItem
        If selObj Is Nothing = False Then
            'deselect item
            ListNotSelected.Items.Add(selObj)
            'delete from ListSelected
            ListSelected.Items.Remove(selObj)
        End If
    End Sub

    Private Sub SplitterLeftRight_SplitterMoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles SplitterLeftRight.SplitterMoved
        RefreshMinSize()
    End Sub

    ''' <summary>
    ''' Sets the minimum width to the splitter's right edge plus a fixed 144 pixels for text and
    ''' keeps the minimum height. A splitter at Left 200 with Width 4 gives a minimum width of 348.
    ''' </summary>
    Public Sub RefreshMinSize()
        Dim iPixelWidthOfText As Integer = 144
        Dim s As New Size(SplitterLeftRight.Left + SplitterLeftRight.Width + iPixelWidthOfText, Me.MinimumSize.Height)
        Me.MinimumSize = s
    End Sub

End Class
