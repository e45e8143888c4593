Imports Act.Framework.PickLists

''' <summary>
''' The host stand-in with the SybeVel plug-in loaded, logged on to a copy of the sample database,
''' showing the contact detail view with one AutoData3 placed on it (as a layout places it).
''' </summary>
Friend Class TestHost
    Implements IDisposable

    Public ReadOnly App As Act.UI.ActApplication
    Public ReadOnly Plugin As New DalraRel.SybeVel6.Plugin.SybeVelManager
    Public ReadOnly Control As AutoData3
    Private ReadOnly m_sDatabase As String

    Shared Sub New()
        ' Mono's VB compiler (vbnc) is the stand-in in stubs/vbnc.
        Dim sDir As String = IO.Path.GetDirectoryName(GetType(TestHost).Assembly.Location)
        Do Until sDir Is Nothing OrElse IO.Directory.Exists(IO.Path.Combine(sDir, "stubs", "vbnc"))
            sDir = IO.Path.GetDirectoryName(sDir)
        Loop
        If sDir IsNot Nothing Then
            Environment.SetEnvironmentVariable("PATH", IO.Path.Combine(sDir, "stubs", "vbnc") & IO.Path.PathSeparator & Environment.GetEnvironmentVariable("PATH"))
        End If
    End Sub

    ' Exceptions that the forms' event handlers threw (the message loop hands them here); none may occur.
    Public ReadOnly Exceptions As New List(Of Exception)

    Private Sub OnThreadException(ByVal sender As Object, ByVal e As Threading.ThreadExceptionEventArgs)
        Exceptions.Add(e.Exception)
    End Sub

    Public Sub New()
        AddHandler Application.ThreadException, AddressOf OnThreadException
        m_sDatabase = IO.Path.GetTempFileName()
        IO.File.Copy(Act.Framework.ActFramework.SampleDatabasePath, m_sDatabase, True)
        App = New Act.UI.ActApplication
        App.LoadPlugin(Plugin)
        App.LogOn(m_sDatabase, "Clara Hummel", "")
        App.ChangeCurrentView("ContactDetailView")
        App.Show()
        Control = New AutoData3 With {.Name = "adTest"}
        DirectCast(App.CurrentView, Act.UI.EntityDetailViewBase).AddLayoutControl(Control)
    End Sub

    Public Function Contact(ByVal i As Integer) As Act.Framework.Contacts.Contact
        Return App.ActFramework.Contacts.GetContacts()(i)
    End Function

    Public Sub Show(ByVal oContact As Act.Framework.Contacts.Contact)
        App.UIContactManager.ShowContact(oContact)
    End Sub

    Public Function Value(ByVal sDisplayName As String) As String
        Dim f = App.ActFramework.Contacts.GetContactFieldDescriptor(sDisplayName, True)
        Return CStr(f.GetValue(App.ApplicationState.CurrentContact))
    End Function

    Public Sub SetValue(ByVal sDisplayName As String, ByVal sValue As String)
        Dim f = App.ActFramework.Contacts.GetContactFieldDescriptor(sDisplayName, True)
        f.SetValue(App.ApplicationState.CurrentContact, sValue)
    End Sub

    Public Sub AddPicklist(ByVal sName As String, ByVal ParamArray Entries() As String)
        Dim pl As New PickList(sName, PickListType.String)
        For Each s As String In Entries
            pl.Items.Add(New PickListItem(s, PickListType.String))
        Next
        App.ActFramework.PickLists.UpdatePickList(pl)
    End Sub

    ''' <summary>
    ''' What a click does behind the licence check: the source, then the picklist (preselected from
    ''' the first target field), then the output.
    ''' </summary>
    Public Function Run() As String
        Dim sResult As String = Control.calcSource(Control.Source, DalraRel.SybeVel6.Plugin.ActGlobal.ActRegion.Contact)
        If sResult IsNot Nothing AndAlso Not String.IsNullOrEmpty(Control.Picklist) Then
            sResult = Control.m_oAutoData.usePicklist(Control.Picklist, sResult, Control.SourceComment, Split(Control.TargetFields, ";")(0), Control.Expandable, Control.Multiple)
        End If
        If sResult IsNot Nothing Then
            Control.displayOutput(sResult, DalraRel.SybeVel6.Plugin.ActGlobal.ActRegion.Contact, Control.TargetFields, Control.OverwriteAlways, False, False)
        End If
        Return sResult
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        RemoveHandler Application.ThreadException, AddressOf OnThreadException
        App.Dispose()
        Try
            IO.File.Delete(m_sDatabase)
        Catch
        End Try
        Assert.Empty(Exceptions)
    End Sub
End Class

''' <summary>
''' Closes the modal dialogs a job opens (message boxes, picklist forms) so no test waits on a
''' user: each one's texts are kept, and the given action (or a press of the named button) ends it.
''' </summary>
Friend Class DialogCloser
    Implements IDisposable

    Public ReadOnly Texts As New List(Of String)
    Private ReadOnly m_Answer As Action(Of Form)
    Private WithEvents m_Timer As New Timer With {.Interval = 100}

    Public Sub New(Optional ByVal answer As Action(Of Form) = Nothing)
        m_Answer = answer
        m_Timer.Start()
    End Sub

    Public Shared Function Press(ByVal sButton As String) As Action(Of Form)
        Return Sub(f) FindButton(f, sButton).PerformClick()
    End Function

    Public Shared Function FindButton(ByVal c As System.Windows.Forms.Control, ByVal sText As String) As Button
        For Each child As System.Windows.Forms.Control In c.Controls
            If TypeOf child Is Button AndAlso (child.Text.Replace("&", "") = sText OrElse child.Name = sText) Then Return DirectCast(child, Button)
            Dim b As Button = FindButton(child, sText)
            If b IsNot Nothing Then Return b
        Next
        Return Nothing
    End Function

    Private Shared Sub Collect(ByVal c As System.Windows.Forms.Control, ByVal sb As Text.StringBuilder)
        sb.Append(c.Text).Append(" ")
        ' Mono's message box draws its text; it keeps it in a field.
        Dim fi = c.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        If fi IsNot Nothing Then sb.Append(fi.GetValue(c)).Append(" ")
        For Each child As System.Windows.Forms.Control In c.Controls
            Collect(child, sb)
        Next
    End Sub

    ' The dialogs being answered: another closer, made by an answer, answers the dialogs it opens.
    Private Shared ReadOnly m_Answering As New List(Of Form)

    Private Sub m_Timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_Timer.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            If f.Modal AndAlso f.Visible AndAlso f.IsHandleCreated AndAlso Not m_Answering.Contains(f) Then
                m_Timer.Stop()
                m_Answering.Add(f)
                Dim sb As New Text.StringBuilder
                Collect(f, sb)
                Texts.Add(sb.ToString())
                If m_Answer IsNot Nothing Then m_Answer(f)
                If f.Visible Then f.Close()
                m_Answering.Remove(f)
                m_Timer.Start()
                Exit For
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Timer.Stop()
        m_Timer.Dispose()
    End Sub
End Class

''' <summary>
''' The property grid's editor service, as the layout designer hands it to a UITypeEditor.
''' </summary>
Friend Class EditorService
    Implements IServiceProvider, System.Windows.Forms.Design.IWindowsFormsEditorService

    Public Function GetService(ByVal serviceType As Type) As Object Implements IServiceProvider.GetService
        Return If(serviceType Is GetType(System.Windows.Forms.Design.IWindowsFormsEditorService), Me, Nothing)
    End Function

    Public Function ShowDialog(ByVal dialog As Form) As DialogResult Implements System.Windows.Forms.Design.IWindowsFormsEditorService.ShowDialog
        Return dialog.ShowDialog()
    End Function

    Public Sub DropDownControl(ByVal control As System.Windows.Forms.Control) Implements System.Windows.Forms.Design.IWindowsFormsEditorService.DropDownControl
    End Sub

    Public Sub CloseDropDown() Implements System.Windows.Forms.Design.IWindowsFormsEditorService.CloseDropDown
    End Sub
End Class
