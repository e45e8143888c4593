' Dialog that lists icons, preselects one by its full key and reports the chosen key back. The
' list view must be filled before SelectIcon is called, since SelectIcon finds items by key;
' IconManager fills it, then calls SelectIcon, ShowDialog and GetSelectedIcon in that order.
' Selecting an item updates a preview picture and label, and clicking the preview cycles the list
' view's display mode.
Namespace Icons
Public Class FormIconSelection

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub SelectIcon(ByVal sIconFullName As String)

        ' A name with no underscore cannot be a group_icon key, so it is replaced by the default
        ' before the lookup; for example "abc" becomes ResIcons.defaultIcon.
        If String.IsNullOrEmpty(sIconFullName) OrElse sIconFullName.IndexOf("_"c) < 0 Then
            sIconFullName = ResIcons.defaultIcon
        End If

        If Me.ListViewIcons.Items.Count > 0 Then
            ' Runs at most twice: a missing name falls back to the default once, and a missing
            ' default ends the loop after the message.
            Do
                If Me.ListViewIcons.Items.ContainsKey(sIconFullName) Then
                    ' Icon ist vorhanden, also selektieren
                    Me.ListViewIcons.Items(sIconFullName).Selected = True
                    Exit Do
                Else
                    ' Icon nicht vorhanden
                    If String.Compare(sIconFullName, ResIcons.defaultIcon, True) = 0 Then
                        ' Standard-Icon ist nicht vorhanden
                        MsgBox(String.Format("Fehler in Icon-Resource. Das Icon '{0}' wurde nicht gefunden.", sIconFullName))
                        ' normale Exit Do
                        Exit Do
                    Else
                        ' Selektieren des Standard-Icons
                        sIconFullName = ResIcons.defaultIcon
                        ' Durchlauf nochmals (aber nur einmal, da andernfalls oben Exit Do)
                    End If
                End If
            Loop
        End If

    End Sub

    Public Function GetSelectedIcon() As String

        If Me.ListViewIcons.Items.Count = 0 Then
            ' es gibt gar kein Icon
            MsgBox("Fehler bei Icon-Resource. Es gibt keine Icons.")
            Return ResIcons.defaultIcon
        End If

        ' No selection yields the default key; otherwise MultiSelect is off, so item 0 is the
        ' single choice.
        If Me.ListViewIcons.SelectedItems Is Nothing OrElse Me.ListViewIcons.SelectedItems.Count = 0 Then
            ' nicht gefunden, das Standard-Icon liefern
            Return ResIcons.defaultIcon
        Else
            ' es ist nur ein Icon auswählbar
            Return Me.ListViewIcons.SelectedItems(0).Name
        End If

    End Function

    Private Sub ListViewIcons_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListViewIcons.SelectedIndexChanged
        If Me.ListViewIcons.SelectedItems Is Nothing Then
            Exit Sub
        End If
        If Me.ListViewIcons.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        Try
            Me.pbSelectedIcon.Image = Me.ListViewIcons.SmallImageList.Images(Me.ListViewIcons.SelectedItems(0).ImageIndex)
            Me.lbSelectedIconName.Text = Me.ListViewIcons.SelectedItems(0).Group.Name & "_" & Me.ListViewIcons.SelectedItems(0).Text
        Catch ex As Exception
        End Try
    End Sub

    Private Sub pbSelectedIcon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pbSelectedIcon.Click
        Dim iView As Integer
        ' View values cycle 0 to 3: SmallIcon (2) goes to List (3), then to LargeIcon (0); Tile
        ' (4) is never reached.
        iView = (Me.ListViewIcons.View + 1) Mod 4
        Me.ListViewIcons.View = iView

    End Sub
End Class
End Namespace
