''' <summary>
''' Lets the user choose string pick lists by moving names between an available list and a selected
''' list. On load, the semicolon-separated Value is trimmed, stripped of blanks and of
''' case-insensitive duplicates, and put into ListSelected. ListNotSelected then gets every
''' string-type pick list from the framework that is not already selected. The framework application
''' is reached through a plugin found by its type name; if that plugin is missing, a message is
''' shown and the form closes. Buttons and double-clicks move the selected item across, and the
''' minimum width follows the splitter.
''' </summary>
Public Class PickListSelectionForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set only by getACTOpt; when it stays Nothing, Load stops before filling any list.
    ''' </summary>
    Friend m_ACTOpt As WrapperACTOpt
    Friend m_ACTApp As Act.UI.ActApplication
    Friend Value As String
    ''' <summary>
    ''' Holds the cleaned entries from Load and is used to leave selected names out of the available
    ''' list. Later moves between the lists do not update it.
    ''' </summary>
    Friend sPickListArray() As String

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub PickListSelectionForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim iVar, iBackVar As Integer
        Dim bInUse As Boolean

        getACTApp()
        If m_ACTOpt Is Nothing Then Exit Sub

        'Parse Value und bereinige unvollst„ndige Eintr„ge
        If Not Value Is Nothing Then
            ' Example: " A; b ;a;;C" splits to "A","b","a","","C". "a" matches "A" and is blanked,
            ' the empty entry is blank too, and both are removed, leaving "A","b","C".
            sPickListArray = Value.Split(CChar(";"))
            iVar = 0
            While iVar <= sPickListArray.Length - 1
                sPickListArray(iVar) = sPickListArray(iVar).Trim

                Dim iCount As Integer
                ' Each entry is compared only with earlier, already cleaned entries, so the first
                ' spelling of a duplicate is kept.
                For iCount = 0 To iVar - 1
                    If sPickListArray(iCount).ToLower = sPickListArray(iVar).ToLower Then
                        sPickListArray(iVar) = ""
                        Exit For
                    End If
                Next
                ' Removal shifts later entries left and shrinks the array by one. iVar is stepped
                ' back so the entry moved into this index is checked next. A Value of "" ends as a
                ' zero-length array.
                If sPickListArray(iVar) = "" Then
                    For iCount = iVar + 1 To sPickListArray.Length - 1
                        sPickListArray(iCount - 1) = sPickListArray(iCount)
                    Next
                    ReDim Preserve sPickListArray(sPickListArray.Length - 2)
                    iVar -= 1
                End If
                iVar += 1
            End While

            ListSelected.Items.AddRange(sPickListArray)
        End If

        ' Name comparison is case-insensitive, matching the duplicate check above.
        For Each objPickList As Act.Framework.PickLists.PickList In m_ACTApp.ActFramework.PickLists.GetPickLists
            If objPickList.Type = Act.Framework.PickLists.PickListType.String Then
                bInUse = False
                If Not sPickListArray Is Nothing Then
                    For iVar = 0 To sPickListArray.Length - 1
                        If sPickListArray(iVar).ToLower = objPickList.Name.ToLower Then
                            bInUse = True
                            Exit For
                        End If
                    Next
                End If
                If Not bInUse Then
                    ListNotSelected.Items.Add(objPickList.Name)
                End If
            End If
        Next
        RefreshMinSize()
    End Sub

    Private Sub getACTApp()
        ' Cleared first so a failed search leaves m_ACTApp empty.
        m_ACTApp = Nothing

        Try
            Dim enumPlugins As IEnumerator = Act.UI.ActApplication.Instance.PluginManager.GetEnumerator
            If Not enumPlugins Is Nothing Then
                While enumPlugins.MoveNext
                    ' The first plugin whose exact type name matches is used.
                    If TypeOf (enumPlugins.Current) Is Act.UI.IPlugin AndAlso enumPlugins.Current.GetType.FullName.ToString = "DalraRel.SybeVel6.Plugin.SybeVelManager" Then
                        getACTOpt(enumPlugins.Current)
                        Exit While
                    End If
                End While
            End If

        Catch e As Exception

            ' After an error, the Nothing check below still runs and closes the form.
            MessageBox.Show(e.Message)
        End Try

        If m_ACTOpt Is Nothing Then
            Dim rm As New clRes("locStrings")
            MsgBox(rm.GetText(clRes.enmResText.ACTOptNichtGefunden))
            Me.Close()
        End If
    End Sub

    Private Sub getACTOpt(ByVal obj As Object)
        m_ACTOpt = New WrapperACTOpt
        m_ACTOpt.ACTOpt = obj
        ' The application comes from the plugin through the wrapper rather than from the global
        ' instance used for the search.
        m_ACTApp = m_ACTOpt.ACTOpt.ACTApp
    End Sub

    Private Sub ListNotSelected_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListNotSelected.SelectedIndexChanged
        ' An index of -1 means no item is selected.
        If ListNotSelected.SelectedIndex > -1 Then
            cmdSelect.Enabled = True
        Else
            cmdSelect.Enabled = False
        End If
    End Sub

    Private Sub ListSelected_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListSelected.SelectedIndexChanged
        If ListSelected.SelectedIndex > -1 Then
            cmdDeselect.Enabled = True
        Else
            cmdDeselect.Enabled = False
        End If
    End Sub

    Private Sub cmdSelect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSelect.Click
        Dim o = ListNotSelected.SelectedItem

        ' The same object is added to one list and removed from the other, so its text is carried
        ' over unchanged.
        If Not o Is Nothing Then
            ListSelected.Items.Add(o)
            ListNotSelected.Items.Remove(o)
        End If
    End Sub

    Private Sub ListNotSelected_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListNotSelected.DoubleClick
        Dim o = ListNotSelected.SelectedItem

        If Not o Is Nothing Then
            ListSelected.Items.Add(o)
            ListNotSelected.Items.Remove(o)
        End If
    End Sub

    Private Sub cmdDeselect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDeselect.Click
        Dim o = ListSelected.SelectedItem

        If Not o Is Nothing Then
            ListNotSelected.Items.Add(o)
            ListSelected.Items.Remove(o)
        End If
    End Sub

    Private Sub ListSelected_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListSelected.DoubleClick
        Dim o = ListSelected.SelectedItem

        If Not o Is Nothing Then
            ListNotSelected.Items.Add(o)
            ListSelected.Items.Remove(o)
        End If
    End Sub

    Private Sub SplitterLeftRight_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles SplitterLeftRight.SplitterMoved
        RefreshMinSize()
    End Sub

    Public Sub RefreshMinSize()
        ' Min. Size so anpassen, da# die Max. Gr”áe u. a. von der Schriftgr”áe abh„ngt
        Dim sizMinimumSize As Size
        ' Width in pixels kept free for the right-hand list beyond the splitter.
        Dim iPixelWidthOfText As Integer = 144

        sizMinimumSize.Height = Me.MinimumSize.Height
        ' Example: splitter Left 200 and Width 4 give a minimum width of 200 + 4 + 144 = 348; the
        ' height is left unchanged.
        sizMinimumSize.Width = Me.SplitterLeftRight.Left + Me.SplitterLeftRight.Width + iPixelWidthOfText
        Me.MinimumSize = sizMinimumSize
    End Sub
End Class
