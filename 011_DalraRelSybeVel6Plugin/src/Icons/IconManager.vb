' Loads every Icon-typed property of ResIcons into a 16-pixel and a 32-pixel image list keyed by
' property name, and uses them to fill the icon selection dialog. The lists are built once in the
' constructor; SelectIcon fills the dialog's list view, grouping items by the text before the
' underscore, preselects the given name and returns the chosen key, or the original one on cancel.
' GetIcon is shared and reads a single icon straight from the resource manager, falling back to
' the default icon.
Imports System.Drawing
Imports System.Reflection
Imports System.Windows.Forms

Namespace Icons
Public Class IconManager

    ''' <summary>
    ''' Both lists hold the same icons under the same keys in the same order, so one image index
    ''' serves both views.
    ''' </summary>
    Private m_ilIcon16 As New ImageList
    Private m_ilIcon32 As New ImageList

    Sub New()
        With m_ilIcon16
            .ImageSize = New Size(16, 16)
            .ColorDepth = ColorDepth.Depth32Bit
            .TransparentColor = Color.White
        End With

        With m_ilIcon32
            .ImageSize = New Size(32, 32)
            .ColorDepth = ColorDepth.Depth32Bit
            .TransparentColor = Color.Transparent
        End With

        FillImageListsFromResourceIcons()
    End Sub

    Private Sub FillImageListsFromResourceIcons()
        Dim sIconName As String
        Dim iIcon As Icon
        Dim objImgProv As Object
        Dim aiProp() As PropertyInfo

        objImgProv = New ResIcons
        aiProp = objImgProv.GetType.GetProperties(BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance)

        ' Makes resource lookups by name case-insensitive for the property getters below and for
        ' GetIcon.
        ResIcons.ResourceManager.IgnoreCase = True
        For lIndex As Integer = 0 To aiProp.Length - 1
            If aiProp(lIndex).PropertyType Is GetType(Icon) Then
                sIconName = aiProp(lIndex).Name
                iIcon = aiProp(lIndex).GetValue(objImgProv, Nothing)
                ' Only the small list is checked, but both lists get each add together, which
                ' keeps their indexes aligned.
                If Not Me.m_ilIcon16.Images.ContainsKey(sIconName) Then
                    ' noch nicht vorhanden
                    Me.m_ilIcon16.Images.Add(sIconName, iIcon)
                    Me.m_ilIcon32.Images.Add(sIconName, iIcon)
                End If
            End If
        Next lIndex

    End Sub

    Private Sub FillListViewWithImages(ByVal lvImages As ListView)
        Dim sFullName As String
        Dim m_sGroupName As String
        Dim m_sIconName As String
        Dim oGroup As System.Windows.Forms.ListViewGroup
        Dim oItem As System.Windows.Forms.ListViewItem

        With lvImages
            .SmallImageList = Me.m_ilIcon16
            .LargeImageList = Me.m_ilIcon32

            .Items.Clear()
            For i As Integer = 0 To .SmallImageList.Images.Count - 1
                sFullName = .SmallImageList.Images.Keys(i)
                ' A key such as "Tools_Save" gives group "Tools" and item text "Save";
                ' RemoveEmptyEntries makes "Tools__Save" split the same way.
                m_sGroupName = sFullName.Split(New Char() {"_"c}, StringSplitOptions.RemoveEmptyEntries)(0)
                m_sIconName = sFullName.Split(New Char() {"_"c}, StringSplitOptions.RemoveEmptyEntries)(1)
                If .Groups.Item(m_sGroupName) Is Nothing Then
                    ' Gruppe existiert noch nicht
                    oGroup = New System.Windows.Forms.ListViewGroup(m_sGroupName, m_sGroupName)
                    oGroup.Name = m_sGroupName
                    .Groups.Add(oGroup)
                Else
                    ' Gruppe existiert schon
                    oGroup = .Groups.Item(m_sGroupName)
                End If
                oItem = .Items.Add(m_sIconName)
                ' Naming the item with the full key lets FormIconSelection find it with
                ' ContainsKey and return it from GetSelectedIcon.
                .Items(i).Name = sFullName
                .Items(i).ImageIndex = .SmallImageList.Images.IndexOfKey(.Items(i).Name)
                oItem.Group = oGroup
            Next i

            .MultiSelect = False
            .View = System.Windows.Forms.View.SmallIcon
            .Columns.Add("Name", 150)

        End With

    End Sub

    Public Function SelectIcon(ByVal sDefaultIcon As String) As String
        Using oFormIconSelection As New FormIconSelection

        FillListViewWithImages(oFormIconSelection.ListViewIcons)
        ' Preselection has to follow filling, because SelectIcon looks items up by key.
        oFormIconSelection.SelectIcon(sDefaultIcon)
        If oFormIconSelection.ShowDialog = Windows.Forms.DialogResult.Cancel Then
            Return sDefaultIcon
        Else
            Return oFormIconSelection.GetSelectedIcon()
        End If
        End Using

    End Function

    ''' <summary>
    ''' returns the icon with the given full name
    ''' if the icon is not found, no exception is thrown and the default icon is returned
    ''' </summary>
    Public Shared Function GetIcon(ByVal sIconFullName As String) As Icon
        Dim oResObject As Object
        ResIcons.ResourceManager.IgnoreCase = True
        ' A missing name gives Nothing rather than an exception, which triggers the fallback to
        ' the default icon.
        oResObject = ResIcons.ResourceManager.GetObject(sIconFullName)
        If oResObject Is Nothing Then
            oResObject = ResIcons.ResourceManager.GetObject(ResIcons.defaultIcon)
        End If
        Return oResObject
    End Function


End Class
End Namespace
