Imports DalraRel.SybeVel6.Plugin

' The host stand-in over a copy of its sample database, with 011 loaded the way the host start
' loads it, and a closer for the modal dialogs the plug-in opens (they would block under Xvfb).
Public Class TestHost
    Implements IDisposable

    Public ReadOnly Database As String
    Public App As Act.UI.ActApplication
    ''' <summary>The captions and texts of the dialogs closed so far.</summary>
    Public ReadOnly Dialogs As New List(Of String)
    ''' <summary>Decides for each dialog that opens: return False to leave it open for now.</summary>
    Public OnDialog As Func(Of Form, Boolean) = Function(f) True
    Private ReadOnly m_oCloser As New Timer With {.Interval = 100}

    Public Sub New(Optional ByVal sDatabase As String = Nothing)
        Database = sDatabase
        If Database Is Nothing Then
            Database = IO.Path.Combine(IO.Path.GetTempPath(), "SybeVel6Tests-" & Guid.NewGuid().ToString("N") & ".xml")
            IO.File.Copy(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SampleDatabase.xml"), Database)
        End If
        AddHandler m_oCloser.Tick, AddressOf CloseDialogs
        m_oCloser.Start()
        Start()
    End Sub

    ''' <summary>A new host window with the plug-in loaded from its assembly, as the host start does.</summary>
    Public Sub Start()
        App = New Act.UI.ActApplication
        Assert.Equal(1, App.LoadPluginAssembly(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DalraRelSybeVel6Plugin.dll")))
    End Sub

    Public ReadOnly Property Manager As SybeVelManager
        Get
            Return App.PluginManager.Cast(Of Object).OfType(Of SybeVelManager).Single()
        End Get
    End Property

    Public Sub LogOn()
        App.LogOn(Database, "Clara Hummel", "")
    End Sub

    ''' <summary>Logs off (the host writes its database back) and closes the window.</summary>
    Public Sub Quit()
        App.LogOff()
        App.Dispose()
    End Sub

    Public Function FindCommand(ByVal sURN As String) As Act.UI.Core.CommandBarControl
        Return App.Explorer.CommandBarCollection.GetBarControl(sURN)
    End Function

    ''' <summary>
    ''' Activates one of the manager's own parts (e.g. "_MenuItemManager", "_StatusPlugin") as a
    ''' licensed logon does: tests begin behind the licence check.
    ''' </summary>
    Public Function ActivatePart(ByVal sField As String) As Object
        Dim oPart As Object = GetType(SybeVelManager).GetField(sField, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Manager)
        oPart.activate()
        Return oPart
    End Function

    Private Sub CloseDialogs(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If Not f.Modal Then Continue For
            If Not OnDialog(f) Then Continue For
            Dim oText As Reflection.FieldInfo = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Dialogs.Add(f.Text & ": " & If(oText Is Nothing, f.GetType().Name, CStr(oText.GetValue(f))))
            If f.DialogResult = DialogResult.None Then f.DialogResult = DialogResult.Cancel
            f.Close()
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If App IsNot Nothing AndAlso Not App.IsDisposed Then Quit()
        m_oCloser.Stop()
        m_oCloser.Dispose()
    End Sub
End Class
