' Adds ribbon buttons to Word that save, print and create history through the Act! add-in, and
' fills its Save As dialog for the user. The Save and Save As handlers read the active document's
' folder, extension and name into shared fields. When the document is an Act! template, they arm a
' polling timer and then call Document.Save. Each timer tick, on a separate thread, looks for the
' dialog through a DialogRemoteController and types the stored folder and file name into its edit
' control. m_oTimerLock guards the pending-button state so that a new click and an old tick do not
' overlap.
Imports Microsoft.Office.Tools.Ribbon

Public Class RibbonAddIns

    ''' <summary>
    ''' Identifies which click armed the dialog watch. The timer tick acts only on ActSave and
    ''' ActSaveAs. None means no watch is pending, and a tick that sees None does nothing.
    ''' </summary>
    Private Enum AddInButtons
        None = 0
        ActSave = 1
        ActSaveAs = 2
        ActPrint = 3
        ActCreateHistory = 4
        Info = 5
    End Enum

    ''' <summary>
    ''' Created on first use by GetLibraryTabURI and kept, so the port is looked up once per ribbon
    ''' instance.
    ''' </summary>
    Private m_oACTRemotePort As Act.Shared.Utilities.TcpPortNumber
    ''' <summary>
    ''' Created in the Load handler. Every other handler uses it without a null check, so Load must
    ''' run before any button or timer code.
    ''' </summary>
    Private m_oError As ErrorManager
    ''' <summary>
    ''' Created lazily by StartTimer and reused for every later watch. Its Elapsed event runs on a
    ''' thread-pool thread, not on the ribbon's thread.
    ''' </summary>
    Private m_oTimer As Timers.Timer
    ''' <summary>
    ''' Guards m_lButtonPressed, m_lCount and the timer's Enabled state, which the click handlers
    ''' and the timer thread both change.
    ''' </summary>
    Private ReadOnly m_oTimerLock As New Object
    ''' <summary>
    ''' Created on the first timer tick and reused, so a found dialog and control stay in this
    ''' object between ticks.
    ''' </summary>
    Private m_oDialogSaveAs As DialogRemoteController
    ''' <summary>
    ''' Counts down the remaining ticks of the current watch. StartTimer sets it to 20, and the
    ''' watch gives up when it reaches zero.
    ''' </summary>
    Private m_lCount As Integer
    ''' <summary>
    ''' Written under m_oTimerLock by the click handlers and by StopDialogWatch. OnTimer_Elapsed
    ''' reads it to choose what to type and clears it when finished.
    ''' </summary>
    Private m_lButtonPressed As AddInButtons
    ''' <summary>
    ''' True when the active document has no path and carries the new-template document variable.
    ''' The timer then types only the folder, with no file name.
    ''' </summary>
    Private m_bIsNewActTemplate As Boolean
    ''' <summary>
    ''' The three document fields are filled by the click handlers and read later by timer ticks. A
    ''' new click stops an earlier dialog watch before it fills them again.
    ''' </summary>
    Private m_sActiveDocumentDirectory As String
    Private m_sActiveDocumentExtension As String
    Private m_sActiveDocumentFileName As String

#Region " Ribbon Events "

    ''' <summary>
    ''' Only logs the close. The handler added in Load is never removed here.
    ''' </summary>
    Private Sub RibbonAddIns_Close(sender As Object, e As EventArgs) Handles Me.Close
        m_oError.LogMessage("Close")
    End Sub

    ''' <summary>
    ''' The error manager must be created first, because the log call right after it and every other
    ''' handler use m_oError.
    ''' </summary>
    Private Sub RibbonAddIns_Load(sender As Object, e As RibbonUIEventArgs) Handles Me.Load
        m_oError = New ErrorManager
        m_oError.LogMessage("Load")
        ' Runs once per ribbon load, so the add-in logs each save Word makes, including autosaves.
        AddHandler Globals.AOWAddIn.Application.DocumentBeforeSave, AddressOf OnBeforeDocumentSave
    End Sub

#End Region

#Region " Ribbon Buttons "

    ''' <summary>
    ''' Sends an Act! template through Document.Save while a timer fills the dialog that the save
    ''' brings up. When the Act! add-in is not loaded, it falls back to Word's own Save command
    ''' button instead.
    ''' </summary>
    Private Sub ButtonSave_Click(sender As Object, e As RibbonControlEventArgs) Handles ButtonActSave.Click
        ' Ends any watch from an earlier click before the shared document fields are overwritten,
        ' so a late tick cannot type a mix of old and new values.
        StopDialogWatch()
        m_oError.ClearError()
        m_bIsNewActTemplate = False
        Dim bIsTimerStarted As Boolean = False

        ' Each helper records an error in m_oError on failure. Jumping to CleanUp then shows that
        ' error. For an unsaved document such as "Document1", the directory and extension come
        ' back empty, which is what marks a new template below.
        If Not TryGetActiveDocumentDirectory(Globals.AOWAddIn.Application, m_sActiveDocumentDirectory) Then GoTo CleanUp
        If Not TryGetActiveDocumentExtension(Globals.AOWAddIn.Application, m_sActiveDocumentExtension) Then GoTo CleanUp
        If Not TryGetActiveDocumentFileName(Globals.AOWAddIn.Application, m_sActiveDocumentFileName) Then GoTo CleanUp

        ' The Act! paths run only when a COM add-in with the expected ProgId is registered.
        ' Otherwise the plain Save command is used.
        If ActAddInExist(AddInRes.constProdIdActWordAddIn23) Then
            'Act! Word add-in is available
            If String.IsNullOrEmpty(m_sActiveDocumentDirectory) = True And String.IsNullOrEmpty(m_sActiveDocumentExtension) = True And ActDocumentVariableExist(AddInRes.constDocVariableACTNewTemplate) = True Then
                'new Act! template
                m_bIsNewActTemplate = True
                'get the templates directory
                If Not TryGetTemplateFolder(m_sActiveDocumentDirectory) Then GoTo CleanUp
                ' TryGetTemplateFolder has replaced the empty directory with the folder Act!
                ' reports. If that folder does not exist, the user is told and the directory is
                ' cleared, so the tick leaves the dialog's default folder in place.
                If IO.Directory.Exists(m_sActiveDocumentDirectory) = False Then
                    MsgBox(String.Format(AddInRes.errUnableToFindTheLetterAndEmailTemplateFolderX, m_sActiveDocumentDirectory), MsgBoxStyle.Information)
                    m_sActiveDocumentDirectory = String.Empty
                End If
                ' The watch is armed even when the folder was cleared. The tick then finds the
                ' dialog but types nothing.
                bIsTimerStarted = True
                m_oError.LogMessage("BtnSave: IsNewACTTemplate={0}, Directory='{1}' File='{2}'", m_bIsNewActTemplate, m_sActiveDocumentDirectory, m_sActiveDocumentFileName)
            End If
            ' The extension comparison ignores case, so ".ADT" and ".adt" match the same way for
            ' any constant value. This branch keeps the document's own folder, taken from its full
            ' name.
            If String.Compare(m_sActiveDocumentExtension, AddInRes.constActWordTemplateFileExtension, True) = 0 And ActDocumentVariableExist(AddInRes.constDocVariableACTTemplate) = True Then
                'existing Act! template with 'doc-variables'
                m_bIsNewActTemplate = False
                ' Checks the folder the document was opened from. A missing folder is cleared so
                ' the tick does not type a path that cannot be used.
                If IO.Directory.Exists(m_sActiveDocumentDirectory) = False Then
                    MsgBox(String.Format(AddInRes.errUnableToFindTheLetterAndEmailTemplateFolderX, m_sActiveDocumentDirectory), MsgBoxStyle.Information)
                    m_sActiveDocumentDirectory = String.Empty
                End If
                bIsTimerStarted = True
                m_oError.LogMessage("BtnSave: IsNewACTTemplate={0}, Directory='{1}' File='{2}'", m_bIsNewActTemplate, m_sActiveDocumentDirectory, m_sActiveDocumentFileName)
            End If

            m_oError.LogMessage("Act! AddIn '{0}' detected. Calling Document.Save...", AddInRes.constProdIdActWordAddIn23)
            ' Cleared first, so a save that needs no watch leaves no stale button for a timer
            ' tick. It is set again inside the lock, together with StartTimer, so a tick never
            ' sees the button without a fresh count.
            m_lButtonPressed = AddInButtons.None
            If bIsTimerStarted = True Then
                SyncLock m_oTimerLock
                m_lButtonPressed = AddInButtons.ActSave
                StartTimer()
                End SyncLock
            End If
            ' Called after the timer is armed. For a document without a path, Word shows a modal
            ' dialog here and this thread waits, while the timer thread finds and fills that
            ' dialog.
            Globals.AOWAddIn.Application.ActiveDocument.Save()
        Else
            m_oError.LogMessage("Old Act! AddIn detected or no Act!-AddIn. Calling CommandButtonId 3-Save...", AddInRes.constProdIdActWordAddIn23)
            ' The log message names 3 as Word's Save command ID. A missing button is reported by
            ' TryExecuteCommandButton with its own message box.
            If TryExecuteCommandButton(Globals.AOWAddIn.Application, 3) Then
            End If
        End If

' Reached on success and on every failure. Only errors recorded in m_oError are shown here.
CleanUp:
        If m_oError.HasAnError Then
            m_oError.ShowError(MsgBoxStyle.Exclamation)
        End If
    End Sub

    ''' <summary>
    ''' Follows the same steps as the Save handler. The only differences are that the watch is
    ''' tagged ActSaveAs, which changes what the tick types, and that the fallback command ID is
    ''' 748, which the log calls Save As.
    ''' </summary>
    Private Sub ButtonActSaveAs_Click(sender As Object, e As RibbonControlEventArgs) Handles ButtonActSaveAs.Click
        StopDialogWatch()
        m_oError.ClearError()
        m_bIsNewActTemplate = False
        Dim bIsTimerStarted As Boolean = False

        If Not TryGetActiveDocumentDirectory(Globals.AOWAddIn.Application, m_sActiveDocumentDirectory) Then GoTo CleanUp
        If Not TryGetActiveDocumentExtension(Globals.AOWAddIn.Application, m_sActiveDocumentExtension) Then GoTo CleanUp
        If Not TryGetActiveDocumentFileName(Globals.AOWAddIn.Application, m_sActiveDocumentFileName) Then GoTo CleanUp

        If ActAddInExist(AddInRes.constProdIdActWordAddIn23) Then
            'Act! Word add-in is available
            If String.IsNullOrEmpty(m_sActiveDocumentDirectory) = True And String.IsNullOrEmpty(m_sActiveDocumentExtension) = True And ActDocumentVariableExist(AddInRes.constDocVariableACTNewTemplate) = True Then
                'new Act! template
                m_bIsNewActTemplate = True
                'get the templates directory
                If Not TryGetTemplateFolder(m_sActiveDocumentDirectory) Then GoTo CleanUp
                If IO.Directory.Exists(m_sActiveDocumentDirectory) = False Then
                    MsgBox(String.Format(AddInRes.errUnableToFindTheLetterAndEmailTemplateFolderX, m_sActiveDocumentDirectory), MsgBoxStyle.Information)
                    m_sActiveDocumentDirectory = String.Empty
                End If
                bIsTimerStarted = True
                m_oError.LogMessage("BtnSaveAs: IsNewACTTemplate={0}, Directory='{1}' File='{2}'", m_bIsNewActTemplate, m_sActiveDocumentDirectory, m_sActiveDocumentFileName)
            End If
            If String.Compare(m_sActiveDocumentExtension, AddInRes.constActWordTemplateFileExtension, True) = 0 And ActDocumentVariableExist(AddInRes.constDocVariableACTTemplate) = True Then
                'existing Act! template with 'doc-variables'
                m_bIsNewActTemplate = False
                If IO.Directory.Exists(m_sActiveDocumentDirectory) = False Then
                    MsgBox(String.Format(AddInRes.errUnableToFindTheLetterAndEmailTemplateFolderX, m_sActiveDocumentDirectory), MsgBoxStyle.Information)
                    m_sActiveDocumentDirectory = String.Empty
                End If
                bIsTimerStarted = True
                m_oError.LogMessage("BtnSaveAs: IsNewACTTemplate={0}, Directory='{1}' File='{2}'", m_bIsNewActTemplate, m_sActiveDocumentDirectory, m_sActiveDocumentFileName)
            End If

            m_oError.LogMessage("Act! AddIn '{0}' detected. Calling Document.Save...", AddInRes.constProdIdActWordAddIn23)
            m_lButtonPressed = AddInButtons.None
            If bIsTimerStarted = True Then
                SyncLock m_oTimerLock
                m_lButtonPressed = AddInButtons.ActSaveAs
                StartTimer()
                End SyncLock
            End If
            ' Document.Save, not SaveAs, is called here too. The timer watch is what sends the
            ' Save As values.
            Globals.AOWAddIn.Application.ActiveDocument.Save()
        Else
            m_oError.LogMessage("Old Act! AddIn detected or no Act!-AddIn. Calling CommandButtonId 748-Save As...", AddInRes.constProdIdActWordAddIn23)
            If TryExecuteCommandButton(Globals.AOWAddIn.Application, 748) Then
            End If
        End If

CleanUp:
        If m_oError.HasAnError Then
            m_oError.ShowError(MsgBoxStyle.Exclamation)
        End If

    End Sub

    ''' <summary>
    ''' Runs Word's command bar button with ID 4 directly. There is no Act! check, and no error is
    ''' shown through m_oError.
    ''' </summary>
    Private Sub ButtonACTPrint_Click(sender As Object, e As RibbonControlEventArgs) Handles ButtonActPrint.Click
        TryExecuteCommandButton(Globals.AOWAddIn.Application, 4)
    End Sub

    ''' <summary>
    ''' Reads the document ID stored in the Act! template variable and asks the Act! remoting server
    ''' to create a contact history entry for it.
    ''' </summary>
    Private Sub ButtonCreateHistory_Click(sender As Object, e As RibbonControlEventArgs) Handles ButtonActCreateHistory.Click
        Dim oACTOfficeAddin As Act.UI.Remoting.Common.IOfficeAddin
        Dim sWddDocumentID As String
        Dim sACTLibraryTabURI As String

        sWddDocumentID = String.Empty
        m_oError.ClearError()

        'call the mail method
        If TryGetDocID(Globals.AOWAddIn.Application, sWddDocumentID) = False Then
            m_oError.SetError(AddInRes.errWhileGettingDocumentID)
            GoTo CleanUp
        End If
        ' TryGetDocID returns True even when no variable matched, so an empty ID has to be caught
        ' separately here.
        If String.IsNullOrEmpty(sWddDocumentID) = True Then
            m_oError.SetError(AddInRes.errNoDocumnetID)
            GoTo CleanUp
        End If
        Try
            sACTLibraryTabURI = GetLibraryTabURI()
            ' Activator.GetObject builds a .NET Remoting proxy for the tcp URI without contacting
            ' the server. A server that is not reachable usually shows up only at the
            ' CreateContactHistory call.
            oACTOfficeAddin = CType(Activator.GetObject(GetType(Act.UI.Remoting.Common.IOfficeAddin), sACTLibraryTabURI), Act.UI.Remoting.Common.IOfficeAddin)
        Catch ex As Exception
            m_oError.SetError(ex, AddInRes.errWhileCreatingRemotingObjectX, "Act.UI.Remoting.Common.IOfficeAddin")
            GoTo CleanUp
        End Try
        If oACTOfficeAddin Is Nothing Then
            m_oError.SetError(AddInRes.errMissingRemotingObject)
            GoTo CleanUp
        End If
        'call the remoting method
        Try
            ' The first real round trip to the server. Connection and server errors are both
            ' reported here as a failure of CreateContactHistory.
            oACTOfficeAddin.CreateContactHistory(sWddDocumentID)
        Catch ex As Exception
            m_oError.SetError(ex, AddInRes.errWhileExecutingRemotingMethodX, "CreateContactHistory")
            GoTo CleanUp
        End Try

CleanUp:
        If m_oError.HasAnError Then
            m_oError.ShowError(MsgBoxStyle.Exclamation)
        End If

    End Sub

    ''' <summary>
    ''' Loads the WordAdapter type from the Act.Office.Addin assembly by name, builds it around the
    ''' Word Application object and calls its field-dialog method late-bound. No compile-time
    ''' reference to that assembly is needed.
    ''' </summary>
    Private Sub ButtonShowFieldList_Click(sender As Object, e As RibbonControlEventArgs) Handles ButtonShowFieldList.Click
        Dim oWordAdapterHandle As Runtime.Remoting.ObjectHandle = Nothing
        Dim oWordAdapterObject As Object
        Dim oShowCmdMethodInfo As Reflection.MethodInfo = Nothing
        Dim sShowCmdMethod As String
        Dim iBindingFlags As Integer
        Dim oArgs() As Object

        m_oError.ClearError()

        If Globals.AOWAddIn.Application Is Nothing Then
            m_oError.SetError(AddInRes.errMissingApplicationObject)
            GoTo CleanUp
        End If

        If Globals.AOWAddIn.Application.ActiveDocument Is Nothing Then
            m_oError.SetError(AddInRes.errMissingActiveDocument)
            GoTo CleanUp
        End If

        Try
            'create an instance of the WordAdapter object
            iBindingFlags = CInt(Reflection.BindingFlags.CreateInstance)
            oArgs = New Object() {Globals.AOWAddIn.Application}
            ' The arguments are the assembly name, the type name, ignoreCase True, the
            ' CreateInstance binding flag, the default binder, oArgs as the constructor arguments,
            ' and no culture or activation attributes. The Word Application object is passed to
            ' the WordAdapter constructor.
            oWordAdapterHandle = Activator.CreateInstance("Act.Office.Addin", "Act.UI.Office.Plugins.WordAdapter", True, iBindingFlags, Nothing, oArgs, Nothing, Nothing)
        Catch ex As Exception
            m_oError.SetError(ex, AddInRes.errAnErrorOccurredWhileCreatingTheWordAdapterObject)
            GoTo CleanUp
        End Try

        If oWordAdapterHandle Is Nothing Then
            m_oError.SetError(AddInRes.errUnableToGetWordAdapterObjectHandler)
            GoTo CleanUp
        End If

        ' CreateInstance returns an ObjectHandle. Unwrap gives back the actual WordAdapter
        ' instance, on which reflection can then work.
        Try
            'Unwrap the ObjectHandle to get the WordAdapter object
            oWordAdapterObject = oWordAdapterHandle.Unwrap()
        Catch ex As Exception
            m_oError.SetError(ex, AddInRes.errAnErrorOccurredWhileUnwrappingTheWordAdapterObject)
            GoTo CleanUp
        End Try

        'get the method info using reflection for the method to run
        sShowCmdMethod = "InvokeShowAddTemplateFieldsDialog"
        Try
            ' GetMethod with only a name searches public members. It returns Nothing, handled
            ' below, when the method is missing, and throws when the name is overloaded.
            oShowCmdMethodInfo = oWordAdapterObject.GetType.GetMethod(sShowCmdMethod)
        Catch ex As Exception
            m_oError.SetError(ex, AddInRes.errAnErrorOccurredWhileGettingTheMethodXFromTheWordAdapteObject, sShowCmdMethod)
            GoTo CleanUp
        End Try

        If oShowCmdMethodInfo Is Nothing Then
            m_oError.SetError(AddInRes.errUnableToFindMethodXFromTheWordAdapterObject, sShowCmdMethod)
            GoTo CleanUp
        End If

        'run the method from the WordAdapter object
        Try
            ' The method is called with no arguments, so it must take no parameters, or Invoke
            ' throws and the error is shown.
            oShowCmdMethodInfo.Invoke(oWordAdapterObject, Nothing)
        Catch ex As Exception
            m_oError.SetError(ex, AddInRes.errAnErrorOccurredWhileInvokingTheMethodXFromTheWordAdapterObject, sShowCmdMethod)
            GoTo CleanUp
        End Try

CleanUp:
        If m_oError.HasAnError Then
            m_oError.ShowError(MsgBoxStyle.Exclamation)
        End If

    End Sub

    ''' <summary>
    ''' Builds a diagnostic text from three independent Try blocks, so a failure in one section
    ''' still lets the others and the final message box appear.
    ''' </summary>
    Private Sub ButtonInfo_Click(sender As Object, e As RibbonControlEventArgs) Handles ButtonInfo.Click
        Dim oDocAssemblyCurrent As Reflection.Assembly
        Dim oAttributeType As Type
        Dim sb As New Text.StringBuilder

        Try
            ' get the current working assembly
            oDocAssemblyCurrent = Reflection.Assembly.GetExecutingAssembly()
            ' display the app name with version
            oAttributeType = GetType(Reflection.AssemblyProductAttribute)
            ' If the assembly lacks the attribute, GetCustomAttribute returns Nothing. Reading
            ' .Product then throws, and the Catch adds the exception message in place of the
            ' remaining header text.
            sb.Append(CType(Attribute.GetCustomAttribute(oDocAssemblyCurrent, oAttributeType), Reflection.AssemblyProductAttribute).Product)
            sb.Append(" Version ")
            sb.AppendLine(oDocAssemblyCurrent.GetName().Version.ToString())
            ' display the copyright and the company's name
            oAttributeType = GetType(Reflection.AssemblyCopyrightAttribute)
            sb.Append(CType(Attribute.GetCustomAttribute(oDocAssemblyCurrent, oAttributeType), Reflection.AssemblyCopyrightAttribute).Copyright)
            sb.Append(" by ")
            oAttributeType = GetType(Reflection.AssemblyCompanyAttribute)
            sb.AppendLine(CType(Attribute.GetCustomAttribute(oDocAssemblyCurrent, oAttributeType), Reflection.AssemblyCompanyAttribute).Company)
        Catch ex As Exception
            sb.AppendLine(String.Empty)
            sb.AppendLine(ex.Message)
        End Try

        sb.AppendLine(String.Empty)

        ' Lists every registered COM add-in with its ProgId and Guid. This is the same collection
        ' ActAddInExist searches.
        Try
            Dim oColl As Microsoft.Office.Core.COMAddIns = Globals.AOWAddIn.Application.COMAddIns
            Dim iLoops As Integer

            ' Display the registered AddIns for testing purposes.
            sb.AppendLine(String.Format("COM-AddIns: {0}", oColl.Count))
            ' Office COM collections start at index 1, so the loop runs from 1 to Count inclusive.
            For iLoops = 1 To oColl.Count
                sb.AppendLine(String.Format("{0}. {1}", iLoops, oColl.Item(iLoops).ProgId))
                sb.AppendLine(String.Format("   {0}", oColl.Item(iLoops).Guid))
            Next
        Catch ex As Exception
            sb.AppendLine(ex.ToString)
        End Try

        Try
            If Globals.AOWAddIn.Application Is Nothing Then
                sb.AppendLine(AddInRes.errMissingApplicationObject)
                ' Exit Try skips the rest of this block but still reaches the message box, so the
                ' report is shown without document details.
                Exit Try
            End If

            If Globals.AOWAddIn.Application.ActiveDocument Is Nothing Then
                sb.AppendLine(AddInRes.errMissingActiveDocument)
                Exit Try
            End If

            sb.AppendLine(String.Format("ActiveDocument.FullName: {0}", Globals.AOWAddIn.Application.ActiveDocument.FullName))
            sb.AppendLine(String.Format("ActiveDocument.Saved: {0}", Globals.AOWAddIn.Application.ActiveDocument.Saved))
            sb.AppendLine(String.Format("ActiveDocument.SavedFormat: {0}", Globals.AOWAddIn.Application.ActiveDocument.SaveFormat))
            sb.AppendLine(String.Format("ActiveDocument.SavedEncoding: {0}", Globals.AOWAddIn.Application.ActiveDocument.SaveEncoding))

            'list any end-all-document variables
            If Globals.AOWAddIn.Application.ActiveDocument.Variables IsNot Nothing Then
                Dim oDocVars As Microsoft.Office.Interop.Word.Variables
                Dim oDocVar As Microsoft.Office.Interop.Word.Variable
                oDocVars = Globals.AOWAddIn.Application.ActiveDocument.Variables
                If oDocVars.Count > 0 Then
                    sb.AppendLine(AddInRes.txtDocumentVariables)
                    ' Lists each document variable as "name: value". This shows whether the Act!
                    ' template variables that decide the save path are present.
                    For Each oDocVar In oDocVars
                        sb.AppendLine(String.Format("{0}: {1}", oDocVar.Name, oDocVar.Value))
                    Next
                End If
            End If
        Catch ex As Exception
            sb.AppendLine(ex.Message)
        End Try

        ' The message box is titled with the product name constant. It always appears, whatever
        ' the earlier sections produced.
        MsgBox(sb.ToString, MsgBoxStyle.Information, AddInRes.constProductName)

    End Sub

#End Region

#Region " Private Methods "

    'stop a running dialog watch before the shared fields are filled again
    Private Sub StopDialogWatch()
        ' Clearing the button makes any tick already queued exit at once. Disabling the timer
        ' stops new ticks. Both happen under the lock, so a tick in progress cannot re-enable the
        ' timer in between.
        SyncLock m_oTimerLock
            m_lButtonPressed = AddInButtons.None
            ' The timer is still Nothing until the first watch starts, so there is nothing to stop
            ' before then.
            If m_oTimer IsNot Nothing Then m_oTimer.Enabled = False
        End SyncLock
    End Sub

    'open a timer
    Private Sub StartTimer()
        ' Callers hold m_oTimerLock. The timer is built once and only re-armed afterwards.
        If m_oTimer Is Nothing Then
            m_oTimer = New Timers.Timer
            m_oTimer.Enabled = False
            ' With 250 ms between ticks and 20 ticks per watch, the watch waits at least 20 × 250
            ' = 5000 ms for the dialog. Each tick's own sleeps add to that time.
            m_oTimer.Interval = 250
            ' Removing before adding keeps the tick handler attached exactly once.
            RemoveHandler m_oTimer.Elapsed, AddressOf OnTimer_Elapsed
            AddHandler m_oTimer.Elapsed, AddressOf OnTimer_Elapsed
        End If
        ' Resets the countdown on every start, so a new click always gets the full 20 ticks.
        m_lCount = 20
        m_oTimer.Enabled = True
    End Sub

    'timer handler
    Private Sub OnTimer_Elapsed(ByVal sender As System.Object, ByVal args As System.EventArgs)
        ' Each tick tries once to find the save dialog and its edit control. When both are ready,
        ' it types the stored folder, and for existing templates the file name too. Otherwise it
        ' asks for another tick until the count runs out.
        Dim bIsAnotherTimerEventNeeded As Boolean = False
        Dim bDefaultDialogFound As Boolean = False
        ' The delays are read from user settings on every tick, so changed settings apply to the
        ' next watch without a restart.
        Dim iSettingsDelayBeforeSendFirstKeys As Integer = My.Settings.lDelayBeforeSendFirstKeys
        Dim iSettingsDelayBeforeSendNextText As Integer = My.Settings.lDelayBeforeSendNextText
        Dim iSettingsDelayBetweenChars As Integer = My.Settings.lDelayBetweenChars

        SyncLock m_oTimerLock
        ' Disabled first, so ticks never overlap while this one sleeps and types. The tick is
        ' re-enabled only at CleanUp, when a retry is wanted.
        m_oTimer.Enabled = False
        ' A tick left over from a stopped watch does nothing.
        If m_lButtonPressed = AddInButtons.None Then Exit Sub
        End SyncLock
        bIsAnotherTimerEventNeeded = False
        bDefaultDialogFound = False
        ' The count logged here is the value before this tick decrements it, so the first tick of
        ' a watch logs 20.
        m_oError.LogMessage("Timer count={0}", m_lCount)

        'create the save as dialog controller if needed
        If m_oDialogSaveAs Is Nothing Then
            ' Kept in a field so that the dialog and control found on one tick can be used by the
            ' calls that follow it.
            m_oDialogSaveAs = New DialogRemoteController
        End If

        'expecting the Act save as dialog to come up
        If Not m_oDialogSaveAs.TryFindDialog("OpusApp", "Word", "Act!") Then
            'see if default Word save as dialog is up
            If Not m_oDialogSaveAs.TryFindDialog("OpusApp", "Word", "Speicher") Then
                'default 'save as' dialog still not up , try again
                bIsAnotherTimerEventNeeded = True
                ' The dialog is not up yet. CleanUp decrements the count and re-enables the timer
                ' for another try.
                GoTo CleanUp
            Else
                m_oError.LogMessage("Default 'Save As' dialog appeared.")
                ' bDefaultDialogFound is set only when the 'Speicher' match succeeds, not the 'Act!'
                ' one. Only in that case do the new-template branches below escape the dialog
                ' first.
                bDefaultDialogFound = True
            End If
        Else
            m_oError.LogMessage("Act! Word Add-In 'Save As' dialog appeared.")
        End If

        ' Looks for an Edit child control in the found dialog. All typing below goes through it.
        If Not m_oDialogSaveAs.TryFindControl("Edit") Then
            'the save as dialog didn' t open yet, try again
            bIsAnotherTimerEventNeeded = True
        Else
            ' Both checks must pass on the same tick before any keys are sent. Otherwise the tick
            ' is retried.
            If m_oDialogSaveAs.DialogIsVisible = False Then
                'trying to put focus in the filename edit control will enable the dialog
                'which should never happen before the 'save as' dialog is visible
                'the save as dialog didn' t open yet, try again
                bIsAnotherTimerEventNeeded = True
            Else
                ' The button comes from the click that armed this watch. Any other value, reached
                ' only through an unexpected state, types nothing but still ends the watch.
                Select Case m_lButtonPressed
                    Case AddInButtons.ActSave
                        If m_bIsNewActTemplate = True Then
                            If bDefaultDialogFound = True Then
                                'either a user or a bug (hobbit) selected 'Save As', next dialog found will just be cancelled
                                'send an escape and yet try again
                                m_oError.LogMessage("Sending Escape to 'Save As' dialog and command button ID 748.")
                                ' Closes the dialog that matched the second probe and runs command
                                ' 748 again, so that the dialog which follows is the one the
                                ' typing below is meant for.
                                m_oDialogSaveAs.SendKeyToDialog(ConsoleKey.Escape)
                                'in case the cancel action also popped a last file error message, click on our save as again
                                If TryExecuteCommandButton(Globals.AOWAddIn.Application, 748) Then
                                Else
                                    ' If the command button cannot be found, nothing is typed and
                                    ' no retry is armed. The timer stays disabled until the next
                                    ' click starts a new watch.
                                    GoTo CleanUp
                                End If
                            End If

                            'new Act! template
                            If String.IsNullOrEmpty(m_sActiveDocumentDirectory) = True Then
                                'if no directory, keep the OS option
                            Else
                                'a directory was passed back by Act!, use it --- type any chars in the filename edit control!!! ---
                                System.Windows.Forms.Application.DoEvents()
                                ' DoEvents and the configured pause give the dialog time to accept
                                ' input before its edit control is cleared.
                                System.Threading.Thread.Sleep(iSettingsDelayBeforeSendFirstKeys)
                                m_oDialogSaveAs.ClearEditControl()
                                m_oDialogSaveAs.SendCharsToEditControl(m_sActiveDocumentDirectory, iSettingsDelayBetweenChars)
                                ' Only the folder is typed, followed by Enter. In a standard file
                                ' dialog, Enter on a folder path moves into that folder and leaves
                                ' the file name for the user.
                                m_oDialogSaveAs.SendKeyToDialog(ConsoleKey.Enter)
                            End If
                        Else
                            'existing Act! template or new Act! letter
                            If String.IsNullOrEmpty(m_sActiveDocumentDirectory) = True Then
                                'no path, template opened from OS, keep the OS option
                            Else
                                'use the path in the filename edit control and send the enter key
                                System.Windows.Forms.Application.DoEvents()
                                ' For existing templates, the folder is typed and confirmed first.
                                ' Then the edit control is cleared again and the original file
                                ' name is typed. A second Enter completes the save under the same
                                ' name and folder.
                                System.Threading.Thread.Sleep(iSettingsDelayBeforeSendFirstKeys)
                                m_oDialogSaveAs.ClearEditControl()
                                System.Threading.Thread.Sleep(iSettingsDelayBeforeSendNextText)
                                m_oDialogSaveAs.SendCharsToEditControl(m_sActiveDocumentDirectory, iSettingsDelayBetweenChars)
                                m_oDialogSaveAs.SendKeyToDialog(ConsoleKey.Enter)
                                'the file name edit control
                                System.Threading.Thread.Sleep(iSettingsDelayBeforeSendFirstKeys)
                                m_oDialogSaveAs.ClearEditControl()
                                System.Threading.Thread.Sleep(iSettingsDelayBeforeSendNextText)
                                m_oDialogSaveAs.SendCharsToEditControl(m_sActiveDocumentFileName, iSettingsDelayBetweenChars)
                                m_oDialogSaveAs.SendKeyToDialog(ConsoleKey.Enter)

                            End If
                        End If
                    ' Same steps as the ActSave case, except that the existing-template path below
                    ' stops after typing the file name.
                    Case AddInButtons.ActSaveAs
                        If m_bIsNewActTemplate = True Then
                            If bDefaultDialogFound = True Then
                                'either a user or a bug (hobbit) selected 'Save As', next dialog found will just be cancelled
                                'send an escape and yet try again
                                m_oError.LogMessage("Sending Escape to 'Save As' dialog and command button ID 748.")
                                m_oDialogSaveAs.SendKeyToDialog(ConsoleKey.Escape)
                                'in case the cancel action also popped a last file error message, click on our save as again
                                If TryExecuteCommandButton(Globals.AOWAddIn.Application, 748) Then
                                Else
                                    GoTo CleanUp
                                End If
                            End If

                            'new Act! template ==> a save as of an Act! scratch template
                            If String.IsNullOrEmpty(m_sActiveDocumentDirectory) = True Then
                                'if no directory, keep the OS option
                            Else
                                'a directory was passed back by Act!, use it --- type any chars in the filename edit control!!! ---
                                System.Windows.Forms.Application.DoEvents()
                                System.Threading.Thread.Sleep(iSettingsDelayBeforeSendFirstKeys)
                                m_oDialogSaveAs.ClearEditControl()
                                m_oDialogSaveAs.SendCharsToEditControl(m_sActiveDocumentDirectory, iSettingsDelayBetweenChars)
                                m_oDialogSaveAs.SendKeyToDialog(ConsoleKey.Enter)
                            End If
                        Else
                            'existing Act! template ==> a save as of an Act! template
                            If String.IsNullOrEmpty(m_sActiveDocumentDirectory) = True Then
                                'no path, template opened from OS, keep the OS option
                            Else
                                'use the path in the filename edit control and send the enter key
                                System.Windows.Forms.Application.DoEvents()
                                System.Threading.Thread.Sleep(iSettingsDelayBeforeSendFirstKeys)
                                m_oDialogSaveAs.ClearEditControl()
                                System.Threading.Thread.Sleep(iSettingsDelayBeforeSendNextText)
                                m_oDialogSaveAs.SendCharsToEditControl(m_sActiveDocumentDirectory, iSettingsDelayBetweenChars)
                                m_oDialogSaveAs.SendKeyToDialog(ConsoleKey.Enter)
                                'the file name edit control
                                System.Threading.Thread.Sleep(iSettingsDelayBeforeSendFirstKeys)
                                m_oDialogSaveAs.ClearEditControl()
                                System.Threading.Thread.Sleep(iSettingsDelayBeforeSendNextText)
                                ' No Enter follows the file name in this case, so the dialog stays
                                ' open with the name filled in for the user to confirm.
                                m_oDialogSaveAs.SendCharsToEditControl(m_sActiveDocumentFileName, iSettingsDelayBetweenChars)
                            End If
                        End If
                End Select
                ' Marks the watch as done. CleanUp then finds no retry request and leaves the
                ' timer off.
                m_lButtonPressed = AddInButtons.None
            End If
        End If

CleanUp:
        ' Runs after every tick that passed the early exit, whether it succeeded, failed or is
        ' retrying.
        SyncLock m_oTimerLock
        m_lCount -= 1
        ' After the 20th tick without success, the retry is cancelled and the button cleared, so
        ' later ticks and clicks start from a clean state.
        If m_lCount = 0 Then
            bIsAnotherTimerEventNeeded = False
            m_lButtonPressed = AddInButtons.None
        End If
        If bIsAnotherTimerEventNeeded = True Then
            ' The timer is re-enabled while the lock is held, so StopDialogWatch cannot run
            ' between the decision to retry and the re-arm.
            System.Windows.Forms.Application.DoEvents()
            m_oTimer.Enabled = True
        End If
        End SyncLock

    End Sub

    'Check the port config section
    '- if not in the config yet, ask a tcp port number from ACT!'s tcp port registry store
    'Regardless:
    '- return the remoting server path for the IOfficeAddin object
    Private Function GetLibraryTabURI() As String
        ' TcpPortNumber is given the name "InternetServicesLibraryTab" and supplies the port the
        ' Act! remoting server listens on.
        If m_oACTRemotePort Is Nothing Then
            m_oACTRemotePort = New Act.Shared.Utilities.TcpPortNumber("InternetServicesLibraryTab")
        End If
        Return "tcp://localhost:" & m_oACTRemotePort.Number.ToString() & "/LibraryTab.soap"
    End Function

    'get the template folder from Act!
    Private Function TryGetTemplateFolder(ByRef sTemplateFolder As String) As Boolean
        Dim oACTOfficeAddin As Act.UI.Remoting.Common.IOfficeAddin
        Dim sACTLibraryTabURI As String
        Dim bResult As Boolean = False

        ' The caller passes its own directory field ByRef, so that field is cleared here. It stays
        ' empty whenever this function returns False.
        sTemplateFolder = String.Empty
        Try
            sACTLibraryTabURI = GetLibraryTabURI()
            oACTOfficeAddin = CType(Activator.GetObject(GetType(Act.UI.Remoting.Common.IOfficeAddin), sACTLibraryTabURI), Act.UI.Remoting.Common.IOfficeAddin)
        Catch ex As Exception
            m_oError.SetError(ex, AddInRes.errWhileCreatingRemotingObjectX, "Act.UI.Remoting.Common.IOfficeAddin")
            GoTo CleanUp
        End Try
        If oACTOfficeAddin Is Nothing Then
            m_oError.SetError(AddInRes.errMissingRemotingObject)
            GoTo CleanUp
        End If
        Try
            ' Asks the Act! server for its save directory with True as the argument. The returned
            ' path is used as is. The caller checks whether it exists.
            sTemplateFolder = oACTOfficeAddin.GetSaveDirectory(True)
        Catch ex As Exception
            m_oError.SetError(ex, AddInRes.errWhileExecutingRemotingMethodX, "GetSaveDirectory")
            GoTo CleanUp
        End Try
        bResult = True

CleanUp:
        ' Returns True only after the remote call succeeds. Every failure has already been
        ' recorded in m_oError for the caller's CleanUp.
        TryGetTemplateFolder = bResult
        Exit Function
    End Function

    'release the com interop object
    Private Sub ReleaseComObject(ByVal oObject As Object)
        ' A Nothing argument is skipped, so callers may pass a variable that a loop never
        ' assigned.
        If oObject Is Nothing Then Exit Sub

        Try
            Runtime.InteropServices.Marshal.ReleaseComObject(oObject)
        Catch ex As Exception
            MsgBox(ex.Message())
        Finally
            ' This clears only the ByVal parameter. The caller's variable still holds the released
            ' reference.
            oObject = Nothing
        End Try
    End Sub

    'execute a button on the word's command bar controls
    Private Function TryExecuteCommandButton(ByVal oWordApp As Microsoft.Office.Interop.Word.Application, ByVal lButtonID As Long) As Boolean
        Dim bResult As Boolean = False
        Dim oCmdBtn As Microsoft.Office.Core.CommandBarButton

        'validate input
        If oWordApp Is Nothing Then
            MsgBox(AddInRes.errMissingWordApplicationObject)
            GoTo CleanUp
        End If

        ' Searches all of Word's command bars for a button with this built-in ID. Execute then
        ' runs it as if clicked.
        oCmdBtn = CType(oWordApp.CommandBars.FindControl(Microsoft.Office.Core.MsoControlType.msoControlButton, lButtonID), Microsoft.Office.Core.CommandBarButton)
        ' Failures here are shown straight away in a message box and not recorded in m_oError, so
        ' the callers' CleanUp blocks do not report them again.
        If oCmdBtn Is Nothing Then
            MsgBox(String.Format(AddInRes.errUnableToFindCommandBarButtonWithIDX, lButtonID))
            GoTo CleanUp
        End If

        'click that button
        oCmdBtn.Execute()

        'everything succeeded
        bResult = True

CleanUp:
        TryExecuteCommandButton = bResult
        Exit Function
    End Function

    ''' <summary>
    ''' Only logs the save. SaveAsUI and Cancel are left unchanged, so every save, whether started
    ''' by a button or by Word, goes ahead as Word decided.
    ''' </summary>
    Private Sub OnBeforeDocumentSave(ByVal Doc As Microsoft.Office.Interop.Word.Document, ByRef SaveAsUI As Boolean, ByRef Cancel As Boolean)
        m_oError.LogMessage("Before saving document '{0}' Saved={1} SaveAsUI={2} Cancel={3} IsAutoSave={4}.", Doc.FullName, Doc.Saved, SaveAsUI, Cancel, IsAutoSaveEvent())
        'autosave happening, ignore
        If IsAutoSaveEvent() = True Then
            ' Exits before any later save handling, so autosaves stay logged only.
            Exit Sub
        End If
    End Sub

    'get the active document's directory
    Private Function TryGetActiveDocumentDirectory(ByVal oWordApp As Microsoft.Office.Interop.Word.Application, ByRef sDirectory As String) As Boolean
        Dim bResult As Boolean = False

        If oWordApp Is Nothing Then
            m_oError.SetError(AddInRes.errMissingApplicationObject)
            GoTo CleanUp
        End If

        If oWordApp.ActiveDocument Is Nothing Then
            m_oError.SetError(AddInRes.errMissingActiveDocument)
            GoTo CleanUp
        End If

        ' For a saved "C:\Docs\Letter.docx" this gives "C:\Docs". For an unsaved "Document1",
        ' FullName has no folder, so the result is empty.
        sDirectory = IO.Path.GetDirectoryName(oWordApp.ActiveDocument.FullName)
        bResult = True

CleanUp:
        TryGetActiveDocumentDirectory = bResult
        Exit Function
    End Function

    'get the active document's file extension
    Private Function TryGetActiveDocumentExtension(ByVal oWordApp As Microsoft.Office.Interop.Word.Application, ByRef sFileExtension As String) As Boolean
        Dim bResult As Boolean = False

        If oWordApp Is Nothing Then
            m_oError.SetError(AddInRes.errMissingApplicationObject)
            GoTo CleanUp
        End If

        If oWordApp.ActiveDocument Is Nothing Then
            m_oError.SetError(AddInRes.errMissingActiveDocument)
            GoTo CleanUp
        End If

        ' Includes the leading dot, for example ".docx". It is empty when the name has no
        ' extension, as for an unsaved document.
        sFileExtension = IO.Path.GetExtension(oWordApp.ActiveDocument.FullName)
        bResult = True

CleanUp:
        TryGetActiveDocumentExtension = bResult
        Exit Function
    End Function

    'get the active document's file name
    Private Function TryGetActiveDocumentFileName(ByVal oWordApp As Microsoft.Office.Interop.Word.Application, ByRef sFileName As String) As Boolean
        Dim bResult As Boolean = False

        If oWordApp Is Nothing Then
            m_oError.SetError(AddInRes.errMissingApplicationObject)
            GoTo CleanUp
        End If

        If oWordApp.ActiveDocument Is Nothing Then
            m_oError.SetError(AddInRes.errMissingActiveDocument)
            GoTo CleanUp
        End If

        ' Gives "Letter.docx" for "C:\Docs\Letter.docx". This is the name the timer types back
        ' into the Save As dialog.
        sFileName = IO.Path.GetFileName(oWordApp.ActiveDocument.FullName)
        bResult = True

CleanUp:
        TryGetActiveDocumentFileName = bResult
        Exit Function
    End Function

    'get the host's document ID of the active document: the value of its host template document variable
    Private Function TryGetDocID(ByVal oWordApp As Microsoft.Office.Interop.Word.Application, ByRef sDocID As String) As Boolean
        Dim bResult As Boolean = False

        If oWordApp Is Nothing Then GoTo CleanUp
        If oWordApp.ActiveDocument Is Nothing Then GoTo CleanUp

        ' Set only after the application and document checks pass. On a False return, the caller's
        ' value is left as it was.
        sDocID = String.Empty
        ' The variable name is compared case-insensitively. If several variables match, the last
        ' one enumerated wins.
        For Each oDocVar As Microsoft.Office.Interop.Word.Variable In oWordApp.ActiveDocument.Variables
            If String.Compare(AddInRes.constDocVariableACTTemplate, oDocVar.Name, True) = 0 Then
                sDocID = oDocVar.Value
            End If
        Next
        ' True means the lookup ran, not that a variable was found. An empty sDocID signals that
        ' none matched.
        bResult = True

CleanUp:
        TryGetDocID = bResult
        Exit Function
    End Function

    'get whether a specific Act! 'ACT!' document variable exist in the active document
    Private Function ActDocumentVariableExist(ByVal sActDocVarName As String) As Boolean
        Dim bResult As Boolean = False

        If Globals.AOWAddIn.Application Is Nothing Then GoTo NoData
        If Globals.AOWAddIn.Application.ActiveDocument Is Nothing Then GoTo NoData

        If Globals.AOWAddIn.Application.ActiveDocument.Variables IsNot Nothing Then
            Dim oDocVar As Microsoft.Office.Interop.Word.Variable = Nothing
            Dim oDocVars As Microsoft.Office.Interop.Word.Variables = Nothing

            oDocVars = Globals.AOWAddIn.Application.ActiveDocument.Variables
            If oDocVars.Count > 0 Then
                ' Scans every variable without stopping early. The match ignores case, so "ACT"
                ' and "act" are treated the same.
                For Each oDocVar In oDocVars
                    If String.Compare(sActDocVarName, oDocVar.Name, True) = 0 Then
                        bResult = True
                    End If
                Next
            End If
            ' Releases the last variable enumerated, or nothing if the collection was empty, and
            ' then the collection itself.
            ReleaseComObject(oDocVar)
            ReleaseComObject(oDocVars)
        End If

NoData:
        ActDocumentVariableExist = bResult
        Exit Function
    End Function

    'get whether the Act! word add-in is present
    Private Function ActAddInExist(ByVal sActAddInProdId As String) As Boolean
        ' Called on each Save or Save As click to pick between the Act! path and the plain Word
        ' command.
        Dim bResult As Boolean = False

        If Globals.AOWAddIn.Application Is Nothing Then GoTo NoData
        If Globals.AOWAddIn.Application.COMAddIns Is Nothing Then GoTo NoData

        Dim oColl As Microsoft.Office.Core.COMAddIns = Globals.AOWAddIn.Application.COMAddIns
        Dim iLoops As Integer

        ' Can we find the Act! word add-in
        For iLoops = 1 To oColl.Count
            ' ProgIds are compared case-insensitively across all registered add-ins, whether or
            ' not they are currently connected.
            If String.Compare(sActAddInProdId, oColl.Item(iLoops).ProgId, True) = 0 Then
                bResult = True
            End If
        Next

        ' Releases the COMAddIns wrapper obtained at the start, after the loop has finished with
        ' it.
        ReleaseComObject(oColl)

NoData:
        ActAddInExist = bResult
        Exit Function
    End Function

    ''' <summary>
    ''' Reads the IsAutosaveEvent property of Word's late-bound WordBasic object through reflection,
    ''' because that property is not on the typed interop interface.
    ''' </summary>
    Private Function IsAutoSaveEvent() As Boolean
        Dim bResult As Boolean = False

        If Globals.AOWAddIn.Application Is Nothing Then GoTo NoData
        If Globals.AOWAddIn.Application.WordBasic Is Nothing Then GoTo NoData

        Dim oWordBasic As Object = Globals.AOWAddIn.Application.WordBasic
        Dim oVal As Object

        ' InvokeMember with GetProperty reads the value through COM late binding on the runtime
        ' type of the WordBasic object.
        oVal = oWordBasic.GetType().InvokeMember("IsAutosaveEvent", Reflection.BindingFlags.GetProperty, Nothing, oWordBasic, Nothing)

        ' Released before the result is inspected. The value has already been copied into oVal.
        Runtime.InteropServices.Marshal.ReleaseComObject(oWordBasic)
        If oVal Is Nothing Then GoTo NoData

        ' The value is parsed from its text form. "1" gives True, and any other number, such as
        ' "0", gives False.
        bResult = (Integer.Parse(oVal.ToString()) = 1)

NoData:
        IsAutoSaveEvent = bResult
        Exit Function
    End Function

#End Region

End Class
