Imports DalraRel.SybeVel6.Plugin

Partial Public Class MenuCommandsTests

    ''' <summary>
    ''' Quick search history: each search is stored with the item; after three searches the
    ''' dialog's drop-down offers all three terms, newest first.
    ''' </summary>
    <Fact>
    Public Sub SchnellSuche_HistoryOffersTheLastTermsNewestFirst()
        Using h As New TestHost()
            h.LogOn()
            Dim oItem As MenuItemSchnellSuche = CType(AddItem(h, MenuItemManager.enmMenuFunction.SchnellSuche), MenuItemSchnellSuche)
            oItem.FieldArray = New String() {"TBL_CONTACT.BUSINESS_CITY", "TBL_CONTACT.COMPANYNAME"}
            Dim sOffered() As String = Nothing
            ' The fourth pass with Nothing only opens the dialog to read its drop-down. It leaves
            ' DialogResult unset, so TestHost's closer cancels the dialog and no fourth term is
            ' stored.
            For Each sTerm As String In {"berlin", "Zürich", "datentechnik", Nothing}
                h.OnDialog = Function(f)
                                 Dim frm As SchnellSuche.SchnellSucheForm = TryCast(f, SchnellSuche.SchnellSucheForm)
                                 If frm Is Nothing Then Return True
                                 ' The list is read before this pass's text is set, so each
                                 ' capture holds only the earlier searches. Only the last capture,
                                 ' made after the three OK'd searches, is asserted.
                                 sOffered = frm.cbSuche.Items.Cast(Of String).ToArray()
                                 frm.cbSuche.Text = sTerm
                                 If sTerm IsNot Nothing Then frm.DialogResult = DialogResult.OK
                                 ' True lets CloseDialogs close the form, with Cancel only where
                                 ' DialogResult is still None.
                                 Return True
                             End Function
                Click(h, "ms-ui://DalraRel/SybeVel/SchnellSuche/", oItem)
            Next
            Assert.Equal({"datentechnik", "Zürich", "berlin"}, sOffered)
        End Using
    End Sub

End Class
