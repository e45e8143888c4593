Imports DalraRel.SybeVel6.Plugin
Imports DalraRel.SybeVel6.Plugin.Patch
Imports DalraRel.SybeVel6.Plugin.ActPlus

' 011's patch manager in the host stand-in: the click bot's patches of the host's history/note
' dialogs (linked-records button, control patch), the culture patch and the patch settings.
Public Class PatchTests

    Private Shared Sub Invoke(ByVal o As Object, ByVal sName As String, ParamArray args() As Object)
        o.GetType().GetMethod(sName, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance).Invoke(o, args)
    End Sub

    ''' <summary>
    ''' Opens the host's dialog from its Contacts menu; while it is open, runs the click bot's
    ''' requests for it (as the click bot does when it finds the window) and then hands the
    ''' dialog to the check.
    ''' </summary>
    Private Shared Sub WithDialog(ByVal h As TestHost, ByVal sMenu As String, ByVal sACTPlusPatch As String, ByVal sControlPatch As String, ByVal check As Action(Of Form))
        Dim bChecked As Boolean = False
        h.OnDialog = Function(f)
                         If Not TypeOf f Is Act.UI.AttachedItemDialog OrElse bChecked Then Return True
                         bChecked = True
                         Invoke(h.Manager.ACTPatcher, "m_oClickBot_WantToRunACTPlusPatch", f.Handle, sACTPlusPatch)
                         Invoke(h.Manager.ACTPatcher, "m_oClickBot_WantToRunControlPatch", f.Handle, sControlPatch)
                         check(f)
                         Return True
                     End Function
        h.FindCommand("act-ui://com.act/application/menu/contact/" & sMenu).PerformClick()
        Assert.True(bChecked)
    End Sub

    ''' <summary>The linked-records button's menu (the button's click handler belongs to it).</summary>
    Private Shared Function MenuOf(ByVal oButton As Button) As ContextMenuStrip
        Dim oKey As Object = GetType(Control).GetField("ClickEvent", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing)
        Dim oEvents As ComponentModel.EventHandlerList = CType(GetType(ComponentModel.Component).GetProperty("Events", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(oButton), ComponentModel.EventHandlerList)
        Dim oOwner As ShowLinkedEntitiesButton = oEvents(oKey).GetInvocationList().Select(Function(d) d.Target).OfType(Of ShowLinkedEntitiesButton).Single()
        Return oOwner.ContextMenuStripMain
    End Function

    Private Shared Function Start(ByVal h As TestHost) As ActPlusClass
        h.LogOn()
        h.App.Show()
        Dim oPlus As ActPlusClass = CType(h.ActivatePart("_ActPlus"), ActPlusClass)
        ' (enabled in the Settings window by a licensed user)
        oPlus.Enabled = True
        Return oPlus
    End Function

    ''' <summary>
    ''' The history dialog gets the linked-records button; its menu lists the current contact and
    ''' the records linked to it, and its contact entry makes them the current contact list. The
    ''' control patch gives the details box a scroll bar.
    ''' </summary>
    <Fact>
    Public Sub HistoryDialog_LinkedRecordsButton_GoesToTheContacts()
        Using h As New TestHost()
            Start(h)
            Dim oContact As Act.Framework.Contacts.Contact = h.App.ApplicationState.CurrentContact
            Dim lTexts As New List(Of String)
            WithDialog(h, "recordhistory", "HistoryFormShowEntities", "HistoryForm",
                       Sub(f)
                           Dim oTable As Control = f.Controls(0)
                           Dim oButton As Button = CType(oTable.Controls("ButtonShowLinkedEntities"), Button)
                           Assert.Equal(ScrollBars.Vertical, CType(f.Controls(0).Controls.OfType(Of TextBox).Single(Function(t) t.Multiline), TextBox).ScrollBars)
                           oButton.PerformClick()
                           Dim oMenu As ContextMenuStrip = MenuOf(oButton)
                           lTexts.AddRange(oMenu.Items.Cast(Of ToolStripItem).Select(Function(i) i.Text))
                           oMenu.Items(0).PerformClick()
                           oMenu.Close()
                       End Sub)
            Assert.Contains(String.Format(ResACTPlus.GotoContactWithNum, 1), lTexts)
            Assert.Equal(lTexts.Count, lTexts.Distinct().Count())
            Assert.Equal(New Guid() {oContact.ID}, h.App.ApplicationState.CurrentContactList.Cast(Of Act.Framework.Contacts.Contact).Select(Function(c) c.ID).ToArray())
            Assert.True(h.Dialogs.Count = 1, String.Join("|", h.Dialogs))
        End Using
    End Sub
End Class
