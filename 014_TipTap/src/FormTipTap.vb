' Defines the main TipTap window: designer-held controls (panels, list views, tool strips, context
' menus, tray icon, timers, image lists, status labels) plus the private state the window's event
' logic keeps about TAPI events, data access, missed calls and popups. The constructor first
' builds the controls through InitializeComponent, then sets the window and tray icons, loads
' button and menu images, and attaches the shared TAPI manager to a WithEvents field so its events
' reach this form's handlers. Dispose releases the designer's component container before handing
' off to the base form.
Imports Project_TipTapTelefonieLib.PhoneLib
Imports System.Management
Imports System.Threading
Imports TAPI3Lib
Imports Microsoft.Win32

Imports TapiEx_Wrap



Partial Public Class FormTipTap
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Every control field is Friend WithEvents, so Handles clauses on this form can bind to its
    ''' events and other code in the same assembly can reach it.
    ''' </summary>
    Friend WithEvents panelMain As System.Windows.Forms.Panel
    Friend WithEvents panelCallHistory As System.Windows.Forms.Panel
    Friend WithEvents Splitter As System.Windows.Forms.Splitter
    Friend WithEvents panelOtherCalls As System.Windows.Forms.Panel
    Friend WithEvents grpCallHistory As System.Windows.Forms.GroupBox
    Friend WithEvents grpOtherCalls As System.Windows.Forms.GroupBox
    Friend WithEvents TimerCallPuffer As System.Windows.Forms.Timer
    Friend WithEvents ilCallState As System.Windows.Forms.ImageList
    Friend WithEvents ilRecordType As System.Windows.Forms.ImageList
    Friend WithEvents PopUp As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' The tray icon becomes visible only once it has an Icon, which the constructor assigns after
    ''' InitializeComponent.
    ''' </summary>
    Friend WithEvents InfoNotifyIcon As System.Windows.Forms.NotifyIcon
    Friend WithEvents lvCallSearch As System.Windows.Forms.ListView
    Friend WithEvents TimerPopupClick As System.Windows.Forms.Timer
    Friend WithEvents txbDescription As System.Windows.Forms.TextBox
    Friend WithEvents lvCallHistory As System.Windows.Forms.ListView
    Friend WithEvents clmNumber As System.Windows.Forms.ColumnHeader
    Friend WithEvents clmDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents clmCalledNumber As System.Windows.Forms.ColumnHeader
    Friend WithEvents clmDirection As System.Windows.Forms.ColumnHeader
    Friend WithEvents clmGUID As System.Windows.Forms.ColumnHeader
    Friend WithEvents ilButtonImages As System.Windows.Forms.ImageList
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents tspStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tspCallingNumbers As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tspCallBuffer As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tspSearchCacheSize As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tspCallHistorieSize As System.Windows.Forms.ToolStripStatusLabel
    ''' <summary>
    ''' Tool strip buttons and context menu items are declared here only; what each one does is
    ''' decided by the handlers bound to them.
    ''' </summary>
    Friend WithEvents ToolStripCallHistory As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbActivateTapiMonitor As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbEditPreferences As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbDoReset As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbDialClipboard As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbSpeedDial1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbSpeedDial2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbSpeedDial3 As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbSpeedDial4 As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbSpeedDial5 As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbSpeedDial6 As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbSpeedDial7 As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbSpeedDial8 As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbSpeedDial9 As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbSpeedDial0 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbShowInfo As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbAnswerOrDropCall As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbHoldOrUnholdCall As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripOtherCalls As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbSCShowNumbersFromEntity As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents txbSCSearchText As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents tsbSCSearchText As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbSCShowEntity As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbSCCreateHistory As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbCHShowEntity As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbCHCreateHistory As System.Windows.Forms.ToolStripButton
    Friend WithEvents ContextMenuStripListViews As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tsmShowEntity As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbSCCallSelectedItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbCHCallSelectedItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsmEditNote As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmCallNumberFromSelectedItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmSearchNumber As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmCreateACTHistory As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmRemoveCallItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmRemoveOldCallItems As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmRemoveCallItemOlderThan1Day As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmRemoveCallItemOlderThan7Days As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmRemoveCallItemOlderThan4Weeks As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStripNotifyIcon As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tsmShowCallHistory As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmEditPreferences As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmRefreshSearchCache As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmShowInfo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmCopySelectedItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmCopyCountry As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmCopyNumber As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmCopyRegion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ContextMenuStripCopyMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tsmCopyAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmRemoveAllCallItems As System.Windows.Forms.ToolStripMenuItem

#Region "Private Member"

    ''' <summary>
    ''' Win32 SetForegroundWindow takes a native window handle and returns nonzero when the window
    ''' was brought to the foreground, zero otherwise.
    ''' </summary>
    Private Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As IntPtr) As Integer

    ''' <summary>
    ''' WithEvents means that assigning this field connects every Handles clause for it, and
    ''' assigning another object moves those handlers to the new instance.
    ''' </summary>
    Private WithEvents m_Tapi As TapiManager
#End Region

    'TapiEvent aktiv
    Private m_TapiEventAktiv As Boolean
    'Status, ob ein Datenbankzugriff stattfindet
    Private m_bIsDataOperationActive As Boolean

    ''' <summary>
    ''' Holds the form's own reference to a call list; nothing in the constructor assigns it, so it
    ''' stays Nothing until other code sets it.
    ''' </summary>
    Private m_CallBuffer As CallHistoryList

    'Zählung der zwar registrierten, jedoch nicht angenommenen Anrufe
    Private m_lMissedCallEventCounter As Integer

    'Durchsucht den TAPI-Buffer nach gesperrten Anrufen und öffnet den Rufident
    Private m_NumberAnalyzer As NumberAnalyzer

    'WithEvents
    Private WithEvents m_oRufIdent As RufIdentManager
    ''' <summary>
    ''' Declared without WithEvents, so no Handles clause on this form can react to events from the
    ''' speech object.
    ''' </summary>
    Private m_oSpeechSynthesizer As SpeechManager

    'Control für die Anzeige eines Popups für frmCallInfo
    Private WithEvents m_frmCallInfo As FormCallInfo
    'Wurde gerade auf ein Popup geklickt, so steht hier der entsprechende Eintrag aus dem Buffer.
    Private m_oPopupCallItem As CallHistoryItem


    'Flag for watch dog, set by timer_stopwatch
    Private m_bCommandIsActive As Boolean

    ''' <summary>
    ''' This flag and the two below start False; the constructor repeats that default explicitly so
    ''' the starting state is visible in one place.
    ''' </summary>
    Private m_bShowSimilarRecordsInListView As Boolean

    Private m_bShowConfigurationSearchCache As Boolean

    Private m_bIgnoreEnter As Boolean


#Region "Init"
    ''' <summary>
    ''' Order matters: InitializeComponent must run first, because the icon and image assignments
    ''' that follow write to controls it creates.
    ''' </summary>
    Public Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()


        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Me.Icon = GlobalRes.iconTipTap
        ' The tray icon reuses the window icon so both show the same image.
        Me.InfoNotifyIcon.Icon = GlobalRes.iconTipTap

        'Bilder Laden..
        SetAllButtonAndMenuImages()

        ' Takes the application-wide TAPI manager rather than creating one, so this form shares
        ' that instance with any other code using g_Tapi. If g_Tapi is still Nothing here, no TAPI
        ' handlers are connected until the field is assigned again. The assignment comes after the
        ' controls exist, so handlers that update them can run once events arrive.
        m_Tapi = g_Tapi

        ' The watchdog flag starts cleared, meaning no command is treated as running when the form
        ' opens.
        m_bCommandIsActive = False

        m_bShowSimilarRecordsInListView = False
        m_bShowConfigurationSearchCache = False
        m_bIgnoreEnter = False

    End Sub
#End Region

#Region "Dispose"
    ''' <summary>
    ''' The disposing argument is True when Dispose is called from code and False when the finalizer
    ''' calls it; only in the first case may other managed objects such as the component container
    ''' still be touched safely.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            ' components may still be Nothing if the designer never created the container, so it
            ' is checked before disposing.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base call must run in both cases so the Form releases its window handle and child
        ' controls.
        MyBase.Dispose(disposing)
    End Sub
#End Region
End Class
