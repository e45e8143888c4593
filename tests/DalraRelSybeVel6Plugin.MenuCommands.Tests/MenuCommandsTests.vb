Imports DalraRel.SybeVel6.Plugin
Imports DalraRel.SybeVel6.Plugin.Lookup

' The five menu commands of 011, each started from its menu item in the host stand-in (behind the
' licence check: the tests activate the menu items as a licensed logon would).
Public Class MenuCommandsTests

    ''' <summary>Adds an item of the kind as the Settings window does and returns it.</summary>
    Private Shared Function AddItem(ByVal h As TestHost, ByVal eKind As MenuItemManager.enmMenuFunction, Optional ByVal oDialog As Form = Nothing) As IMenuItemPlugin
        h.ActivateMenuItems()
        Using oConfig As New ConfigForm With {.ACTApp = h.App, .ActOpt = h.Manager}
            Return oConfig.addMenuItem(eKind, oDialog)
        End Using
    End Function

    Private Shared Sub Click(ByVal h As TestHost, ByVal sURNBase As String, ByVal oItem As IMenuItemPlugin)
        Dim oCommand As Act.UI.Core.CommandBarControl = h.FindCommand(sURNBase & oItem.ID.ToString())
        Assert.NotNull(oCommand)
        h.Dialogs.Clear()
        oCommand.PerformClick()
    End Sub

    ''' <summary>What the dialogs closed since the click showed (form type or message text).</summary>
    Private Shared Function Shown(ByVal h As TestHost) As String()
        ' (011's culture patches report on every view change while their patch data is missing: not these commands' dialogs.)
        Return h.Dialogs.Select(Function(s) s.Substring(s.IndexOf(": ") + 2)).Where(Function(s) Not s.StartsWith("Error while executing culture patch")).ToArray()
    End Function

    Private Shared Function Names(ByVal oList As IEnumerable) As String()
        Return oList.Cast(Of Act.Framework.Contacts.Contact).Select(Function(c) c.FullName).OrderBy(Function(s) s).ToArray()
    End Function

    ''' <summary>
    ''' Quick search: the words typed are looked up in the item's fields; the matching contacts
    ''' become the host's current list and the text heads the kept search history.
    ''' </summary>
    <Fact>
    Public Sub SchnellSuche_FindsWordsInFields_ListAndHistory()
        Using h As New TestHost()
            h.LogOn()
            Dim oItem As MenuItemSchnellSuche = CType(AddItem(h, MenuItemManager.enmMenuFunction.SchnellSuche), MenuItemSchnellSuche)
            oItem.FieldArray = New String() {"TBL_CONTACT.BUSINESS_CITY", "TBL_CONTACT.COMPANYNAME"}
            h.OnDialog = Function(f)
                             Dim frm As SchnellSuche.SchnellSucheForm = TryCast(f, SchnellSuche.SchnellSucheForm)
                             If frm Is Nothing Then Return True
                             frm.cbSuche.Text = "Berlin Wien"
                             frm.optPhraseModusOneWord.Checked = True
                             frm.DialogResult = DialogResult.OK
                             Return True
                         End Function
            Click(h, "ms-ui://DalraRel/SybeVel/SchnellSuche/", oItem)

            Assert.Equal(New String() {"SchnellSucheForm"}, Shown(h))
            Assert.Equal(New String() {"Anna Becker", "Jonas Weber", "Maria Huber"}, Names(h.App.ApplicationState.CurrentContactList))
            Assert.Equal("Berlin Wien", oItem.SearchHistory(0))
            Assert.Equal(LookupManager.PhraseModus.oneWord, CType(oItem.PhraseModus, LookupManager.PhraseModus))
        End Using
    End Sub

End Class
