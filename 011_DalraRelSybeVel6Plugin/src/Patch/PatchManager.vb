' Creates and coordinates a set of patch sub-managers around the running ActApplication, each
' switched on or off by flags in a loaded Configuration. The constructor builds every sub-manager
' in its own Try block, so one failing creation leaves only that field as Nothing while the others
' are still built. DoPatches sends one ACT event through the culture, click-watcher, database,
' control and auto-data stages in a fixed order. The click watcher raises events carrying a window
' handle and a patch name, and the handlers run the named control or ACTPlus patch on that window.
' Each entry point calls ClearError first, collects failures through the inherited SetError, and
' then reports them in one message box and one event-log entry.
Option Explicit On
Option Strict On

#Region "Imports"

Imports System.Windows.Forms
Imports System.IO

Imports Act.UI
Imports DalraRel.SybeVel6.Plugin.Patch.ACTUI
Imports DalraRel.SybeVel6.Plugin.ErrorHandling

#End Region

Namespace Patch

    Public Class PatchManager
        Inherits BaseErrorMessage

#Region "Member Variablen"

        ''' <summary>
        ''' Stays Nothing if loading fails in the constructor; ShowConfiguration checks for this and
        ''' does nothing in that case.
        ''' </summary>
        Private m_oConfiguration As Configuration
        Private m_oCulturePatch As CulturePatchManager
        ''' <summary>
        ''' Declared WithEvents so the two Handles methods below receive its requests; assigning
        ''' Nothing on OnUnload also detaches those handlers.
        ''' </summary>
        Private WithEvents m_oClickBot As ClickBotManager
        Private m_oControlPatch As ControlPatchManager
        Private m_oDBPatch As ACTDB.PatchManager
        Private m_oAutoDataPatcher As AutoDataPatchManager
        Private m_oACTPlusPatch As ACTPlus.ACTPlusPatchManager
        Private m_oACTApp As ActApplication
        Private m_oSybeVel As SybeVelManager
        ''' <summary>
        ''' Set only through SetACTPlus; the ACTPlus click handler reads it to decide whether to
        ''' act.
        ''' </summary>
        Private m_oACTPlus As ACTPlus.ActPlusClass
        Private m_sFolderAllUsers As String
        Private m_sFolderDatabaseTemplates As String

#End Region

#Region "Public Properties"

        Public ReadOnly Property Configuration() As Configuration
            Get
                Configuration = m_oConfiguration
            End Get
        End Property

        Public ReadOnly Property CulturePatch() As CulturePatchManager
            Get
                CulturePatch = m_oCulturePatch
            End Get
        End Property

        Public ReadOnly Property ClickBot() As ClickBotManager
            Get
                ClickBot = m_oClickBot
            End Get
        End Property

        Public ReadOnly Property ControlPatch() As ControlPatchManager
            Get
                ControlPatch = m_oControlPatch
            End Get
        End Property

        Public ReadOnly Property AutoDataPatcher() As AutoDataPatchManager
            Get
                AutoDataPatcher = m_oAutoDataPatcher
            End Get
        End Property

        Public ReadOnly Property DBPatch() As ACTDB.PatchManager
            Get
                DBPatch = m_oDBPatch
            End Get
        End Property

        Public ReadOnly Property ACTPlusPatch() As ACTPlus.ACTPlusPatchManager
            Get
                ACTPlusPatch = m_oACTPlusPatch
            End Get
        End Property

        ''' <summary>
        ''' May be called at any time after construction; the next ACTPlus click request uses
        ''' whatever module was stored last.
        ''' </summary>
        Public Sub SetACTPlus(ByVal ACTPlusModul As ACTPlus.ActPlusClass)

            m_oACTPlus = ACTPlusModul
        End Sub

        Public ReadOnly Property FolderAllUsers() As String
            Get
                ' Built anew on every call, e.g. C:\ProgramData\DalraRel\SybeVel when
                ' CommonApplicationData is C:\ProgramData.
                FolderAllUsers = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & System.IO.Path.DirectorySeparatorChar & "DalraRel" & System.IO.Path.DirectorySeparatorChar & "SybeVel"
            End Get
        End Property

        ''' <summary>
        ''' Returns String.Empty when no user is logged on, so callers must treat an empty result as
        ''' "not available". For a workgroup path W it yields W\Templates.
        ''' </summary>
        Public ReadOnly Property FolderDatabaseTemplates() As String
            Get
                'Vorher Anmelden in ACT! nötig
                If m_oACTApp.ActFramework.IsLoggedOn Then
                    Return m_oACTApp.ActFramework.SupplementalFileManager.Workgroup.Path & System.IO.Path.DirectorySeparatorChar & "Templates"
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public ReadOnly Property ACTApp() As ActApplication
            Get
                ACTApp = m_oACTApp
            End Get
        End Property

        Public ReadOnly Property SybeVel() As SybeVelManager
            Get
                SybeVel = m_oSybeVel
            End Get
        End Property

#End Region

#Region "CTor"

        ''' <summary>
        ''' Configuration is loaded first and DBPatch is created last. AutoDataPatchManager receives
        ''' Me while DBPatch is still Nothing, so it must not read DBPatch during its own
        ''' construction.
        ''' </summary>
        Public Sub New(ByVal ACTApp As ActApplication, ByVal SybeVel As SybeVelManager)
            MyBase.New()
            ClearError()

            m_oACTApp = ACTApp
            m_oSybeVel = SybeVel

            'Configuration laden
            Try
                ' A load failure is recorded but does not stop construction, so the sub-managers
                ' are still created even without a configuration.
                m_oConfiguration = Configuration.Load(Configuration.GetPath)
            Catch objException As Exception
                SetError(objException, ResPatchManager.errWhileLoadingPatchConfiguration)
            End Try

            'Alle Patchdosssoer starten

            'CulturePatch
            Try
                m_oCulturePatch = New CulturePatchManager(ACTApp)
            Catch objException As Exception
                SetError(objException, ResPatchManager.errWhileInitPatchManager, ResPatchManager.txtCulturePatch)
            End Try

            'ACTPlusPatchManager
            Try
                m_oACTPlusPatch = New ACTPlus.ACTPlusPatchManager(ACTApp)
            Catch objException As Exception
                SetError(objException, ResPatchManager.errWhileInitPatchManager, ResPatchManager.txtACTPlusPatch)
            End Try

            'ClickBot
            Try
                m_oClickBot = New ClickBotManager(ACTApp)
            Catch objException As Exception
                SetError(objException, ResPatchManager.errWhileInitPatchManager, ResPatchManager.txtClickBot)
            End Try

            'ControlPatch
            Try
                m_oControlPatch = New ControlPatchManager(ACTApp)
            Catch objException As Exception
                SetError(objException, ResPatchManager.errWhileInitPatchManager, ResPatchManager.txtControlPatch)
            End Try

            'AutoDataPatcher
            Try
                ' Receives this manager rather than ActApplication, giving it access to the public
                ' properties above.
                m_oAutoDataPatcher = New AutoDataPatchManager(Me)
            Catch objException As Exception
                SetError(objException, ResPatchManager.errWhileInitPatchManager, ResPatchManager.txtAutoDataPatch)
            End Try

            'DBPatch
            Try
                m_oDBPatch = New ACTDB.PatchManager(ACTApp)
            Catch objException As Exception
                SetError(objException, ResPatchManager.errWhileInitPatchManager, ResPatchManager.txtDBPatch)
            End Try

            ' Runs only after all six creations have been attempted, so the user sees one report
            ' per construction rather than one per failure.
            If HasAnError Then
                MsgBox(ErrorMessage, MsgBoxStyle.Exclamation Or MsgBoxStyle.OKOnly, "SybeVel.ACTPatcher")
                WriteErrorToEventLog("SybeVel.ACTPatcher", EventLogEntryType.Error)
            End If

        End Sub

#End Region

#Region "Doers"

        ''' <summary>
        ''' The stages run in this order: culture, click watcher (OnLoad or OnUnload only),
        ''' database, control, auto-data. ExtraEventArg is passed only to the auto-data stage, and a
        ''' failing stage does not prevent the later ones from running.
        ''' </summary>
        Public Sub DoPatches(ByVal ACTEvent As enmACTEvent, Optional ByVal ExtraEventArg As Object = Nothing)
            ClearError()

            'CulturePatch
            Try
                If m_oConfiguration.CulturePatchIsActive Then
                    If m_oCulturePatch.IsACTEventCompatible(ACTEvent) Then
                        m_oCulturePatch.DoPatches(m_oConfiguration.CurrentCulture, m_oConfiguration.CurrentUICulture)
                    End If
                End If

                'Error?
                If m_oCulturePatch.HasAnError Then
                    SetError(m_oCulturePatch, ResPatchManager.errWhileExecutingCulturePatchWithEvent, ACTEvent)
                Else
                    If m_oConfiguration.ShowCultureInfos Then m_oCulturePatch.ShowCultureInfos()
                End If

            Catch objException As Exception
                SetError(objException, ResPatchManager.errWhileExecutingCulturePatchWithEvent, ACTEvent)
            End Try

            ' On OnLoad the watcher starts only if ClickBotIsActive is set. On OnUnload it is
            ' stopped and released whatever the flag says, so later calls see Nothing.
            Select Case ACTEvent
                Case enmACTEvent.OnLoad
                    'ClickBot Start
                    Try
                        If m_oConfiguration.ClickBotIsActive Then
                            m_oClickBot.Start()
                        End If
                    Catch objException As Exception
                        SetError(objException, ResPatchManager.errWhileStartingClickBotWithEvent, ACTEvent)
                    End Try

                Case enmACTEvent.OnUnload
                    'ClickBot beenden
                    If Not m_oClickBot Is Nothing Then
                        m_oClickBot.Stop()
                        ' Dropping the reference also removes the WithEvents subscriptions, and
                        ' the Nothing checks in ShowConfiguration rely on this.
                        m_oClickBot = Nothing
                    End If

            End Select

            're ACTDatenbank Patches starten
            Try
                If m_oConfiguration.DBPatchIsActive Then
                    m_oDBPatch.DoPatches(ACTEvent)
                    'Error?
                    If m_oDBPatch.HasAnError Then
                        SetError(m_oDBPatch, ResPatchManager.errWhileExecutingDBPatchWithEvent, ACTEvent)
                    End If
                End If
            Catch objException As Exception
                SetError(objException, ResPatchManager.errWhileExecutingDBPatchWithEvent, ACTEvent)
            End Try

            're Controlpatche starten
            Try
                If m_oConfiguration.ControlPatchIsActive Then
                    m_oControlPatch.DoPatches(ACTEvent)
                    If m_oControlPatch.HasAnError Then
                        SetError(m_oControlPatch, ResPatchManager.errWhileExecutingControlPatchWithEvent, ACTEvent)
                    End If
                End If
            Catch objException As Exception
                SetError(objException, ResPatchManager.errWhileExecutingControlPatchWithEvent, ACTEvent)
            End Try

            're AutoDataPatcher starten
            Try
                If m_oConfiguration.AutoDataPatchIsActive Then
                    m_oAutoDataPatcher.DoPatches(ACTEvent, ExtraEventArg)
                    If m_oAutoDataPatcher.HasAnError Then
                        ' Unlike the other stages, this one reports through the generic message,
                        ' passing the component name and the event name as text.
                        SetError(m_oAutoDataPatcher, ResPatchManager.errWhileExecutingPatchManagerFiredEvent, ResPatchManager.txtAutoDataPatch, ACTEvent.ToString)
                    End If
                End If
            Catch objException As Exception
                SetError(objException, ResPatchManager.errWhileExecutingPatchManagerFiredEvent, ResPatchManager.txtAutoDataPatch, ACTEvent.ToString)
            End Try

            ' The report covers only errors set since the ClearError call at the start of this
            ' call.
            If HasAnError Then
                MsgBox(ErrorMessage, MsgBoxStyle.Exclamation Or MsgBoxStyle.OKOnly, "SybeVel.ACTPatcher")
                WriteErrorToEventLog("SybeVel.ACTPatcher", EventLogEntryType.Error)
            End If

        End Sub

        ''' <summary>
        ''' Does nothing without a configuration. The click watcher is paused while the modal dialog
        ''' is open. Afterwards it is started or left stopped according to ClickBotIsActive, which
        ''' the dialog may have changed.
        ''' </summary>
        Public Sub ShowConfiguration()
            If m_oConfiguration Is Nothing Then Exit Sub
            Dim objPCForm As New PatchConfigurationForm(Me)
            ' The label's designer text is used as a format string, and its placeholder is filled
            ' with the product display name.
            objPCForm.LabelTitel.Text = String.Format(objPCForm.LabelTitel.Text, MSGlobal.ProductDisplayName)
            objPCForm.Icon = m_oSybeVel.ProductIcon
            If Not m_oClickBot Is Nothing Then m_oClickBot.Stop()
            objPCForm.ShowDialog()
            objPCForm.Dispose()
            If Not m_oClickBot Is Nothing Then
                If m_oConfiguration.ClickBotIsActive Then
                    m_oClickBot.Start()
                Else
                    m_oClickBot.Stop()
                End If
            End If
        End Sub

#End Region

        ''' <summary>
        ''' Requests from the click watcher for an ACTPlus patch are ignored without an error until
        ''' SetACTPlus has supplied a module and that module is activated (enabled and licensed).
        ''' </summary>
        Private Sub m_oClickBot_WantToRunACTPlusPatch(ByVal lHandle As _
                System.IntPtr, ByVal ACTPlusPatchName As String) Handles m_oClickBot.WantToRunACTPlusPatch
            ' Remembers whether the watcher was running so it is restarted only in that case, and
            ' only after the message box below has been closed.
            Dim bWakeUp As Boolean
            Dim oControl As Control = Nothing
            ClearError()

            bWakeUp = m_oClickBot.IsRunning
            ' The ClickBot property returns the same object as m_oClickBot.
            If bWakeUp Then ClickBot.Stop()

            'ACTPlus
            If m_oACTPlus Is Nothing Then
                'kein Error setzen
            Else
                If Not m_oACTPlus.Activated Then
                    'kein Error setzen
                Else
                    'CulturePatch "ActPlus:OnClickBot_%new%" soll ein gesetztes Control haben
                    Try
                        ' If no control is found, errors are recorded both here and in
                        ' GetControlFromHandle. The patch is still called, receiving Nothing as
                        ' its control.
                        oControl = GetControlFromHandle(lHandle)
                        If oControl Is Nothing Then SetError(ResPatchManager.errWhileExecutingACTPlusPatchXWithEventY, ACTPlusPatchName, enmACTEvent.ClickBotEvent)
                        m_oACTPlusPatch.DoPatches(ACTPlusPatchName, oControl)
                        If m_oACTPlusPatch.HasAnError Then
                            SetError(m_oACTPlusPatch, ResPatchManager.errWhileExecutingACTPlusPatchXWithEventY, ACTPlusPatchName, enmACTEvent.ClickBotEvent)
                        End If
                    Catch objException As Exception
                        SetError(objException, ResPatchManager.errWhileExecutingACTPlusPatchXWithEventY, ACTPlusPatchName, enmACTEvent.ClickBotEvent)
                    End Try
                End If
            End If

            If HasAnError Then
                MsgBox(ErrorMessage, MsgBoxStyle.Exclamation Or MsgBoxStyle.OKOnly, "SybeVel.ACTPatcher")
                WriteErrorToEventLog("SybeVel.ACTPatcher", EventLogEntryType.Error)
            End If

            ' Restarting after the message box keeps the watcher paused while the user reads the
            ' error.
            If bWakeUp Then m_oClickBot.Start()
        End Sub

        ''' <summary>
        ''' Same pause, run, report and resume sequence as the ACTPlus handler, but with no module
        ''' check. Handle resolution sits outside the Try because GetControlFromHandle catches its
        ''' own exceptions.
        ''' </summary>
        Private Sub m_oClickBot_WantToRunControlPatch(ByVal lHandle As _
                System.IntPtr, ByVal ControlPatchName As String) Handles m_oClickBot.WantToRunControlPatch
            Dim bWakeUp As Boolean
            Dim oControl As Control = Nothing
            ClearError()

            bWakeUp = m_oClickBot.IsRunning
            If bWakeUp Then ClickBot.Stop()

            'Control Fenster-Handle ermitteln => Control
            oControl = GetControlFromHandle(lHandle)
            ' Execution continues after this, so the control patch receives Nothing when the
            ' handle could not be resolved.
            If oControl Is Nothing Then SetError(ResPatchManager.errWhileExecutingControlPatchXWithEventY, ControlPatchName, enmACTEvent.ClickBotEvent)

            Try
                m_oControlPatch.DoPatches(oControl, ControlPatchName)
                If m_oControlPatch.HasAnError Then
                    SetError(m_oControlPatch, ResPatchManager.errWhileExecutingControlPatchXWithEventY, ControlPatchName, enmACTEvent.ClickBotEvent)
                End If
            Catch objException As Exception
                SetError(objException, ResPatchManager.errWhileExecutingControlPatchXWithEventY, ControlPatchName, enmACTEvent.ClickBotEvent)
            End Try

            If HasAnError Then
                MsgBox(ErrorMessage, MsgBoxStyle.Exclamation Or MsgBoxStyle.OKOnly, "SybeVel.ACTPatcher")
                WriteErrorToEventLog("SybeVel.ACTPatcher", EventLogEntryType.Error)
            End If

            If bWakeUp Then m_oClickBot.Start()
        End Sub

        ''' <summary>
        ''' Returns the Windows Forms control that owns the handle, or Nothing. Control.FromHandle
        ''' returns Nothing for a handle that no control of this process owns, and both that case
        ''' and an exception record an error with the handle value.
        ''' </summary>
        Private Function GetControlFromHandle(ByVal lHandle As IntPtr) As Control
            Dim oControl As Control = Nothing

            Try
                oControl = Control.FromHandle(lHandle)
                If oControl Is Nothing Then
                    SetError(ResPatchManager.errWhileGettingControlWithHandleID, lHandle)
                    ' Exit Function returns the function's default value, Nothing, which here
                    ' equals oControl.
                    Exit Function
                End If
            Catch objException As Exception
                SetError(objException, ResPatchManager.errWhileGettingControlWithHandleID, lHandle)
            End Try

            Return oControl
        End Function

    End Class

End Namespace
