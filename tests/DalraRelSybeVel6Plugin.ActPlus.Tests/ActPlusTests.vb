Imports DalraRel.SybeVel6.Plugin
Imports DalraRel.SybeVel6.Plugin.ActPlus

' 011's ActPlus context menus in the host stand-in, behind the licence check: the tests activate
' ActPlusClass as a licensed logon would, then use the host's context menus or ActPlusClass's own
' handlers.
Public Class ActPlusTests

    Private Shared Function Start(ByVal h As TestHost) As ActPlusClass
        h.LogOn()
        h.App.Show()
        Application.DoEvents()
        Return CType(h.ActivatePart("_ActPlus"), ActPlusClass)
    End Function

    Private Shared Function Field(ByVal o As Object, ByVal sName As String) As Object
        Dim t As Type = o.GetType()
        While t IsNot Nothing
            Dim f As Reflection.FieldInfo = t.GetField(sName, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance)
            If f IsNot Nothing Then Return f.GetValue(o)
            t = t.BaseType
        End While
        Throw New MissingFieldException(o.GetType().Name, sName)
    End Function

    ''' <summary>Calls one of ActPlusClass's own (private) handlers.</summary>
    Private Shared Sub Handler(ByVal oPlus As ActPlusClass, ByVal sName As String, ParamArray args() As Object)
        GetType(ActPlusClass).GetMethod(sName, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance).Invoke(oPlus, args)
    End Sub

    ''' <summary>Shows the list view of the region and selects the rows whose text starts with one of the names.</summary>
    Private Shared Function ShowList(ByVal h As TestHost, ByVal sRegion As String, ParamArray names() As String) As ListView
        h.App.ChangeCurrentView(sRegion & "ListView")
        Dim grid As ListView = CType(Field(h.App.CurrentView, "grid"), ListView)
        Application.DoEvents()
        Assert.NotEmpty(grid.Items)
        For Each it As ListViewItem In grid.Items
            it.Selected = names.Any(Function(n) it.Text.StartsWith(n) OrElse it.SubItems.Cast(Of ListViewItem.ListViewSubItem).Any(Function(s) s.Text = n))
        Next
        Return grid
    End Function

    Private Shared Function Names(ByVal list As IEnumerable) As String()
        Return list.Cast(Of Object).Select(Function(o) CStr(CallByName(o, "Name", CallType.Get))).OrderBy(Function(s) s).ToArray()
    End Function

    ''' <summary>
    ''' Company list: the host's context menu has ActPlus's "search selected" item; clicking it
    ''' makes the selected companies the current company list.
    ''' </summary>
    <Fact>
    Public Sub CompanyList_SearchSelected_FromContextMenu()
        Using h As New TestHost()
            Start(h)
            Dim all As String() = Names(h.App.ActFramework.Companies.GetCompanies(Nothing))
            Dim grid As ListView = ShowList(h, "Company", all(0), all(1))
            Dim oItem As MenuItem = grid.ContextMenu.MenuItems.Cast(Of MenuItem).Single(Function(m) m.Text = ResACTPlus.MenuSelectedCompanies)
            Assert.Equal(2, grid.SelectedItems.Count)
            oItem.PerformClick()
            Application.DoEvents()
            Assert.Equal(New String() {all(0), all(1)}, Names(h.App.ApplicationState.CurrentCompanyList))
            Assert.True(h.Dialogs.Count = 0, String.Join("|", h.Dialogs))
        End Using
    End Sub
End Class
