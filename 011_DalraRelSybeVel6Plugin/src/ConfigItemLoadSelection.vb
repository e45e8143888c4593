''' <summary>
''' Keeps the Load button enabled only while at least one list item is checked, rechecking on form
''' load and after each item check change, with buttons to check or uncheck every item.
''' </summary>
Public Class ConfigItemLoadSelection

	Private Sub ConfigItemLoadSelection_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		refreshButtons()
	End Sub

    Private Sub lvXmlItems_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles lvXmlItems.ItemChecked
        refreshButtons()
    End Sub

    ''' <summary>
    ''' Stops scanning at the first checked item; an empty list leaves Load disabled.
    ''' </summary>
    Private Sub refreshButtons()

        Dim boLoadChecked As Boolean = False
        For i As Integer = 0 To lvXmlItems.Items.Count - 1
            If lvXmlItems.Items(i).Checked Then
                boLoadChecked = True
                Exit For
            End If
        Next

        cmdLoad.Enabled = boLoadChecked

	End Sub

	Private Sub cmdCheckAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCheckAll.Click
		' Each Checked change raises ItemChecked, so refreshButtons reruns for every item and Load
		' updates without an explicit call here.
		For i As Integer = 0 To lvXmlItems.Items.Count - 1
			lvXmlItems.Items(i).Checked = True
		Next
	End Sub

	Private Sub cmdCheckNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCheckNone.Click
		For i As Integer = 0 To lvXmlItems.Items.Count - 1
			lvXmlItems.Items(i).Checked = False
		Next
	End Sub
End Class
