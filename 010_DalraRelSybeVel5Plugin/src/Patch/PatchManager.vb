' Coordinates the patch components of the ACT application: it loads a configuration, builds the
' culture, ACT-Plus, click-bot, control and database patch managers, and runs the active ones
' whenever DoPatches is called for an ACT event. Each step catches its own exceptions and records
' them, together with errors the sub-managers report through HasAnError, in this object's error
' state. That state is written to the event log under one source name at the end of each public
' entry point and event handler. The click bot is started on load and stopped and released on
' unload. It is also paused while the configuration dialog is open, and while one of its events
' runs an ACT-Plus or control patch against the window handle it supplies.
Namespace Patch
Public Class PatchManager
    Inherits Plugin.ErrorHandling.BaseErrorMessage

    ''' <summary>
    ''' Set only in the constructor and stays Nothing if loading fails; ShowConfiguration then
    ''' returns at once, and each configuration check in DoPatches ends up in that stage's catch
    ''' block.
    ''' </summary>
    Private m_oConfiguration As Patch.Configuration

    Private m_oCulturePatch As Plugin.Patch.ACTUI.CulturePatchManager
    ''' <summary>
    ''' Declared WithEvents so the bot's WantToRunACTPlusPatch and WantToRunControlPatch events
    ''' reach the handlers below; assigning Nothing on OnUnload detaches those handlers and makes
    ''' ShowConfiguration skip any restart.
    ''' </summary>
    Private WithEvents m_oClickBot As Plugin.Patch.ACTUI.ClickBotManager
    Private m_oControlPatch As Plugin.Patch.ACTUI.ControlPatchManager
    Private m_oDBPatch As Plugin.Patch.ACTDB.PatchManager
    Private m_oACTPlusPatch As Plugin.ActPlus.ACTPlusPatchManager

    Private m_oACTApp As Act.UI.ActApplication
    ''' <summary>
    ''' Set only through SetACTPlus; while it is Nothing or not Enabled, an ACT-Plus request from
    ''' the click bot only pauses and resumes the bot and runs no patch.
    ''' </summary>
    Private m_oACTPlus As Plugin.ActPlus.ActPlusClass

    Public ReadOnly Property Configuration() As Configuration
        Get
            Return m_oConfiguration
        End Get
    End Property

    Public ReadOnly Property CulturePatch() As ACTUI.CulturePatchManager
        Get
            Return m_oCulturePatch
        End Get
    End Property

    Public ReadOnly Property ClickBot() As ACTUI.ClickBotManager
        Get
            Return m_oClickBot
        End Get
    End Property

    Public ReadOnly Property ControlPatch() As ACTUI.ControlPatchManager
        Get
            Return m_oControlPatch
        End Get
    End Property

    Public ReadOnly Property DBPatch() As ACTDB.PatchManager
        Get
            Return m_oDBPatch
        End Get
    End Property

    Public ReadOnly Property ACTPlusPatch() As Plugin.ActPlus.ACTPlusPatchManager
        Get
            Return m_oACTPlusPatch
        End Get
    End Property

    Public Sub SetACTPlus(ByVal ACTPlusModul As Plugin.ActPlus.ActPlusClass)
        m_oACTPlus = ACTPlusModul
    End Sub

    ''' <summary>
    ''' Each sub-manager is created in its own Try, so a failing constructor leaves only that field
    ''' Nothing while the others still initialise; all failures are then logged together by the
    ''' single check at the end.
    ''' </summary>
    Public Sub New(ByVal ACTApp As Act.UI.ActApplication)
        ClearError()

        m_oACTApp = ACTApp

        Try
            m_oConfiguration = Patch.Configuration.Load(Patch.Configuration.GetPath())

        Catch ex As Exception
            SetError(ex, "Fehler beim Laden der Patch-Konfiguration.")
        End Try

        Try
            m_oCulturePatch = New Patch.ACTUI.CulturePatchManager(ACTApp)
        Catch ex As Exception
            SetError(ex, "Fehler beim Initialisieren vom CulturePatch.")
        End Try


        Try
            m_oACTPlusPatch = New Plugin.ActPlus.ACTPlusPatchManager(ACTApp)
        Catch ex As Exception
            SetError(ex, "Fehler beim Initialisieren vom ACTPlusPatch.")
        End Try

        Try
            m_oClickBot = New Plugin.Patch.ACTUI.ClickBotManager(ACTApp)
        Catch ex As Exception
            SetError(ex, "Fehler beim Initialisieren vom ClickBot.")
        End Try

        Try
            m_oControlPatch = New Plugin.Patch.ACTUI.ControlPatchManager(ACTApp)
        Catch ex As Exception
            SetError(ex, "Fehler beim Initialisieren vom ControlPatch.")
        End Try


        Try
            m_oDBPatch = New Patch.ACTDB.PatchManager(ACTApp)
        Catch ex As Exception
            SetError(ex, "Fehler beim Initialisieren vom DBPatch.")
        End Try

        If HasAnError() Then
            WriteErrorToEventLog("SybeVel5.ACTPatcher", EventLogEntryType.Error)
        End If
    End Sub

    ''' <summary>
    ''' Stages run in a fixed order: culture patch, click-bot start or stop, database patch, control
    ''' patch. Each stage has its own Try, so a failure is recorded and the next stage still runs,
    ''' and one event-log write at the end covers them all.
    ''' </summary>
    Public Sub DoPatches(ByVal ACTEvent As Patch.enmACTEvent)
        ClearError()

        Try
            ' The culture patch runs only when the configuration enables it and the manager
            ' accepts this event; the cultures it applies come from the configuration.
            If m_oConfiguration.CulturePatchIsActive() Then
                ' Wenn es ein für das ACT!-Ereignis kompatibler Patch ist, dann ausführen

                If m_oCulturePatch.IsACTEventCompatible(ACTEvent) Then
                    m_oCulturePatch.DoPatches(m_oConfiguration.CurrentCulture, m_oConfiguration.CurrentUICulture)
                End If
            End If

            If m_oCulturePatch.HasAnError Then
                SetError(m_oCulturePatch, "Fehler beim Ausführen vom CulturePatch, ausgelöst durch das ACT!-Ereignis '{0}'.", ACTEvent)
                ' Leaving the Try here skips ShowCultureInfos after a culture error, but the
                ' click-bot, database and control stages below still run.
                Exit Try
            End If

            If m_oConfiguration.ShowCultureInfos Then
                m_oCulturePatch.ShowCultureInfos()
            End If

        Catch ex As Exception
            SetError(ex, "Fehler beim Ausführen vom CulturePatch, ausgelöst durch das ACT!-Ereignis '{0}'.", ACTEvent)
        End Try

        ' OnLoad starts the bot only if the configuration enables it; OnUnload stops and drops it
        ' regardless of configuration, so no later call can restart it. Other events leave the bot
        ' as it is.
        Select Case ACTEvent
            Case enmACTEvent.OnLoad
                Try
                    If m_oConfiguration.ClickBotIsActive() Then
                        m_oClickBot.Start()
                    End If
                Catch ex As Exception
                    SetError(ex, "Fehler beim Starten vom ClickBot, ausgelöst durch das ACT!-Ereignis '{0}'.", ACTEvent)
                End Try

            Case enmACTEvent.OnUnload
                If Not m_oClickBot Is Nothing Then
                    m_oClickBot.Stop()
                    m_oClickBot = Nothing
                End If
        End Select

        Try
            If m_oConfiguration.DBPatchIsActive() Then
                m_oDBPatch.DoPatches(ACTEvent)

                If m_oDBPatch.HasAnError Then
                    SetError(m_oDBPatch, "Fehler beim Ausführen vom DBPatch, ausgelöst durch das ACT!-Ereignis '{0}'.", ACTEvent)
                End If
            End If
        Catch ex As Exception
            SetError(ex, "Fehler beim Ausführen vom DBPatch, ausgelöst durch das ACT!-Ereignis '{0}'.", ACTEvent)
        End Try

        Try
            If m_oConfiguration.ControlPatchIsActive() Then
                m_oControlPatch.DoPatches(ACTEvent)

                If m_oControlPatch.HasAnError Then
                    SetError(m_oControlPatch, "Fehler beim Ausführen vom ControlPatch, ausgelöst durch das ACT!-Ereignis '{0}'.", ACTEvent)
                End If
            End If
        Catch ex As Exception
            SetError(ex, "Fehler beim Ausführen vom ControlPatch, ausgelöst durch das ACT!-Ereignis '{0}'.", ACTEvent)
        End Try

        If HasAnError Then
            WriteErrorToEventLog("SybeVel5.ACTPatcher", EventLogEntryType.Error)
        End If
    End Sub

    ''' <summary>
    ''' Stops the bot before the modal dialog opens. Afterwards it restarts or keeps it stopped
    ''' according to the ClickBotIsActive setting, which the dialog may have changed; for example,
    ''' if the bot was active and the user disables it, it stays stopped.
    ''' </summary>
    Public Sub ShowConfiguration()
        If m_oConfiguration Is Nothing Then
            Exit Sub
        End If

        Dim oForm As New PatchConfigurationForm(Me)

        If Not m_oClickBot Is Nothing Then m_oClickBot.Stop()
        oForm.ShowDialog()
        oForm.Dispose()

        If m_oClickBot Is Nothing Then
            Exit Sub
        ElseIf Me.m_oConfiguration.ClickBotIsActive Then
            m_oClickBot.Start()
        Else
            m_oClickBot.Stop()
        End If
    End Sub

    ''' <summary>
    ''' Notes whether the bot was running, pauses it while the patch executes, and restarts it only
    ''' if it had been running, so handling an event never starts a stopped bot.
    ''' </summary>
    Private Sub m_oClickBot_WantToRunACTPlusPatch(ByVal lHandle As IntPtr, _
            ByVal ACTPlusPatchName As String) _
            Handles m_oClickBot.WantToRunACTPlusPatch

        Dim oControl As Windows.Forms.Control = Nothing
        Dim IsRunning As Boolean

        ClearError()
        IsRunning = m_oClickBot.IsRunning()
        If IsRunning Then ClickBot.Stop()

        If Not m_oACTPlus Is Nothing AndAlso m_oACTPlus.Enabled Then
            ' The handle comes from the click bot's event and is resolved to a Windows Forms
            ' control inside this process.
            oControl = GetControlFromHandle(lHandle)

            ' A handle that maps to no control is recorded with the patch name and ClickBotEvent
            ' as the triggering event.
            If oControl Is Nothing Then
                SetError("Fehler beim Ausführen vom ACTPlusPatch {0}, ausgelöst durch das ACT!-Ereignis '{1}'.", _
                        ACTPlusPatchName, Patch.enmACTEvent.ClickBotEvent)
            End If

            Try
                m_oACTPlusPatch.DoPatches(ACTPlusPatchName, oControl)

                If m_oACTPlusPatch.HasAnError Then
                    SetError(m_oACTPlusPatch, "Fehler beim Ausführen vom ACTPlusPatch {0}, ausgelöst durch das ACT!-Ereignis '{1}'.", _
                        ACTPlusPatchName, Patch.enmACTEvent.ClickBotEvent)
                End If
            Catch ex As Exception
                SetError(ex, "Fehler beim Ausführen vom ACTPlusPatch {0}, ausgelöst durch das ACT!-Ereignis '{1}'.", _
                    ACTPlusPatchName, Patch.enmACTEvent.ClickBotEvent)
            End Try
        End If

        ' Logged before the bot is restarted, so the error record belongs to this one request.
        If HasAnError Then
            WriteErrorToEventLog("SybeVel5.ACTPatcher", EventLogEntryType.Error)
        End If

        If IsRunning Then m_oClickBot.Start()
    End Sub
    ''' <summary>
    ''' Same pause, run, log and resume pattern as the ACT-Plus handler, but with no module check,
    ''' so it acts on every request the bot raises.
    ''' </summary>
    Private Sub m_oClickBot_WantToRunControlPatch(ByVal lHandle As IntPtr, _
                ByVal ControlPatchName As String) _
            Handles m_oClickBot.WantToRunControlPatch

        Dim oControl As Windows.Forms.Control = Nothing
        Dim IsRunning As Boolean

        ClearError()
        IsRunning = m_oClickBot.IsRunning()
        If IsRunning Then ClickBot.Stop()

        oControl = GetControlFromHandle(lHandle)

        If oControl Is Nothing Then
            SetError("Fehler beim Ausführen vom ControlPatch '{0}', ausgelöst durch das ACT!-Ereignis '{1}'.", _
                    ControlPatchName, Patch.enmACTEvent.ClickBotEvent)
        End If

        Try
            m_oControlPatch.DoPatches(oControl, ControlPatchName)

            If m_oControlPatch.HasAnError Then
                SetError(m_oControlPatch, "Fehler beim Ausführen vom ControlPatch '{0}', ausgelöst durch das ACT!-Ereignis '{1}'.", _
                    ControlPatchName, Patch.enmACTEvent.ClickBotEvent)
            End If
        Catch ex As Exception
            SetError(ex, "Fehler beim Ausführen vom ControlPatch '{0}', ausgelöst durch das ACT!-Ereignis '{1}'.", _
                    ControlPatchName, Patch.enmACTEvent.ClickBotEvent)
        End Try


        If HasAnError Then
            WriteErrorToEventLog("SybeVel5.ACTPatcher", EventLogEntryType.Error)
        End If

        If IsRunning Then m_oClickBot.Start()
    End Sub

    ''' <summary>
    ''' Control.FromHandle returns Nothing when no control is associated with the handle. The result
    ''' is returned in either case and callers test for Nothing, while the lookup failure is also
    ''' recorded on this manager's error state alongside the caller's own message.
    ''' </summary>
    Private Function GetControlFromHandle(ByVal lHandle As IntPtr) As Windows.Forms.Control
        Dim oControl As Windows.Forms.Control = Nothing

        Try
            oControl = Windows.Forms.Control.FromHandle(lHandle)

            If oControl Is Nothing Then
                SetError("Fehler beim Ermitteln des Controls mit der HandleID '{0}'", _
                        lHandle)
                Exit Try
            End If
        Catch ex As Exception
            SetError(ex, "Fehler beim Ermitteln des Controls mit der HandleID '{0}'", _
                    lHandle)
        End Try

        Return oControl
    End Function
End Class
End Namespace
