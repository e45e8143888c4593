Imports Act.UI
Imports System.Diagnostics
Imports DalraRel.SybeVel6.Plugin.ErrorHandling

Namespace BrowserTab
''' <summary>
''' Seite für ein Browserfenster im Dokumentbereich von ACT
''' </summary>
Public Class BrowserTabPage
    Inherits System.Windows.Forms.TabPage
    
#Region " Eigenschaften "

    ''' <summary>
    ''' ACT Instanz
    ''' </summary>
    Private WithEvents m_oActApp As ActApplication
    ''' <summary>
    ''' Instanz der Remote-Kommunikationsklasse
    ''' </summary>
    Private m_oActRemote As DalraRel.ACTRemote.Remote.ACTApp
    ''' <summary>
    ''' Nesting depth of refreshCurrentPage: raised on entry and lowered at its end. The DoEvents
    ''' calls inside can re-enter the method, and a value above 1 tells the nested call not to
    ''' navigate again. Navigating also shows it as a prefix in the status text.
    ''' </summary>
    Private m_lRefreshPageCounter As Integer
    ''' <summary>
    ''' Nesting depth of loadCurrentURL, kept the same way as m_lRefreshPageCounter. Only the
    ''' outermost call, where the value is 1, does any work.
    ''' </summary>
    Private m_lLoadCurrentURLCounter As Integer
    ''' <summary>
    ''' Set once in the constructor. When True the page holds no WebBrowser or toolbar, only
    ''' buttonShowKIBrowser, and refreshes are sent as command lines to the external executable.
    ''' </summary>
    Private m_bIsKIBrowserMode As Boolean

    ''' <summary>
    ''' Name des Registers
    ''' </summary>
    Public Title As String
    ''' <summary>
    ''' Angezeigte URL
    ''' </summary>
    Public URL As String
    ''' <summary>
    ''' Wird geswitched, wenn der Reload Button geklickt wurde
    ''' </summary>
    Public Event ReloadClicked(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' Event, das geswitched wird, wenn ein Browser-Event den Status des Browsers geändert hat
    ''' </summary>
    Public Event StatusChanged(ByVal sender As Object, ByVal Status As String)
    ''' <summary>
    ''' Definiert, ob das Tab über Sichtbarkeitsänderungen benachrichtigt wird oder nicht.
    ''' </summary>
    Public bVisibleEventEnabled As Boolean
    ''' <summary>
    ''' Deferred refresh request: 0 means none, 1 means load the URL, 2 means refresh the page, and
    ''' any other non-zero value loads the URL. RefreshBrowser stores 1 + refreshType while the page
    ''' cannot show content, and webBrowser1_VisibleChanged consumes it.
    ''' </summary>
    Public lMustRefresh As Integer
    ''' <summary>
    ''' The constructor reads DisplayScriptErrors from this item to set the browser's script error
    ''' suppression.
    ''' </summary>
    Friend _BrowserTabItem As BrowserTabItem
    ''' <summary>
    ''' Nothing in KI mode and after KillBrowser, which is why Init checks it before use.
    ''' </summary>
    Friend WithEvents webBrowser1 As System.Windows.Forms.WebBrowser
    Friend WithEvents toolStripMenu As System.Windows.Forms.ToolStrip
    Friend WithEvents buttonReload As System.Windows.Forms.ToolStripButton
    Friend WithEvents buttonBack As System.Windows.Forms.ToolStripButton
    Friend WithEvents buttonForward As System.Windows.Forms.ToolStripButton
    Friend WithEvents buttonPrintPreview As System.Windows.Forms.ToolStripButton
    Friend WithEvents buttonStop As System.Windows.Forms.ToolStripButton
    Friend WithEvents buttonFullview As System.Windows.Forms.ToolStripButton
    Friend WithEvents buttonTileView As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents labelURL As System.Windows.Forms.ToolStripLabel
    ''' <summary>
    ''' Created only in KI mode; in the other mode it stays Nothing, so its Click handler never
    ''' fires.
    ''' </summary>
    Friend WithEvents buttonShowKIBrowser As System.Windows.Forms.Button

    ''' <summary>
    ''' Splitter distance saved by toggleFullview before collapsing an opportunity split container,
    ''' so the next toggle can restore it. It is 0 until the first collapse.
    ''' </summary>
    Private oldSplitterPos As Integer
    ''' <summary>
    ''' Instanz des aktuellen HtmlDocuments im Browserfenster
    ''' </summary>
    Private m_oDoc As HtmlDocument
    ''' <summary>
    ''' Instanz der ErrorClass
    ''' </summary>
    Private m_oError As BaseErrorMessage = New BaseErrorMessage()

    ''' <summary>
    ''' Each member is a distinct power of two, so several can be combined with Or into one flags
    ''' value.
    ''' </summary>
    Private Enum BrowserNavConstants As Integer
        navOpenInNewWindow = &H1
        navNoHistory = &H2
        navNoReadFromCache = &H4
        navNoWriteToCache = &H8
        navAllowAutosearch = &H10
        navBrowserBar = &H20
        navHyperlink = &H40
        navEnforceRestricted = &H80
        navNewWindowsManaged = &H100
        navUntrustedForDownload = &H200
        navTrustedForActiveX = &H400
        navOpenInNewTab = &H800
        'Open in background Tab needs defined ShDocVw Component (Microsoft Internet Explorer) in Project References
        navOpenBackgroundTab = &H1000
        'Windows XP SP2 and later
        navKeepWordWheelText = &H2000
    End Enum
#End Region

    ''' <summary>
    ''' Builds one of two layouts. In KI mode it builds a single centered button. Otherwise it
    ''' builds a toolbar plus an embedded browser that starts on about:blank. Nothing is loaded
    ''' here; loading is left to RefreshBrowser or to the button.
    ''' </summary>
    Public Sub New(ByRef actApp As ActApplication, ByVal BrowserTabItem As BrowserTabItem, sTabName As String, sURL As String)
        MyBase.New()

        Me.m_oActApp = actApp
        m_lRefreshPageCounter = 0
        m_lLoadCurrentURLCounter = 0
        m_bIsKIBrowserMode = False
        Me.Title = sTabName
        Me.URL = sURL
        _BrowserTabItem = BrowserTabItem

        ' ToLower makes the prefix test case-insensitive. Both the prefix and a 64-bit process are
        ' required; either one failing selects the embedded browser branch.
        If sURL.ToLower.StartsWith("kundeninfo") And MSGlobal.IsCurrentProcess64Bit() Then
            m_bIsKIBrowserMode = True

            Me.buttonShowKIBrowser = New System.Windows.Forms.Button()
            Me.SuspendLayout()
            ' 
            ' buttonShowKIBrowser
            ' 
            Me.buttonShowKIBrowser.Name = "buttonShowKIBrowser"
            Me.buttonShowKIBrowser.TabIndex = 0
            ' Centers the 110x32 button using the page size at construction time. For example, an
            ' 800x600 page gives (400-55, 300-16) = (345, 284). Anchor None then keeps it at the
            ' same relative spot when the page is resized.
            Me.buttonShowKIBrowser.Location = New System.Drawing.Point((Me.Width \ 2) - 55, (Me.Height \ 2) - 16)
            Me.buttonShowKIBrowser.Size = New System.Drawing.Size(110, 32)
            Me.buttonShowKIBrowser.Text = ResBrowserTab.txtShow
            Me.buttonShowKIBrowser.Dock = System.Windows.Forms.DockStyle.None
            Me.buttonShowKIBrowser.Anchor = System.Windows.Forms.AnchorStyles.None
            Me.buttonShowKIBrowser.UseVisualStyleBackColor = True
            ' 
            ' BrowserTabPage
            ' 
            Me.Name = Me.Title
            Me.Text = Me.Title
            Me.Controls.Add(Me.buttonShowKIBrowser)
            ' SuspendLayout, ResumeLayout(False) and PerformLayout batch the property changes
            ' above into a single layout pass.
            Me.ResumeLayout(False)
            Me.PerformLayout()
        Else
            Me.webBrowser1 = New System.Windows.Forms.WebBrowser()
            Me.toolStripMenu = New System.Windows.Forms.ToolStrip()
            Me.buttonReload = New System.Windows.Forms.ToolStripButton()
            Me.buttonBack = New System.Windows.Forms.ToolStripButton()
            Me.buttonForward = New System.Windows.Forms.ToolStripButton()
            Me.buttonPrintPreview = New System.Windows.Forms.ToolStripButton()
            Me.buttonStop = New System.Windows.Forms.ToolStripButton()
            Me.buttonFullview = New System.Windows.Forms.ToolStripButton()
            Me.buttonTileView = New System.Windows.Forms.ToolStripButton()
            Me.labelURL = New System.Windows.Forms.ToolStripLabel()
            Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
            Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
            Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
            Me.toolStripMenu.SuspendLayout()
            Me.SuspendLayout()
            ' 
            ' webBrowser1
            ' 
            Me.webBrowser1.Dock = System.Windows.Forms.DockStyle.Fill
            ' Dock Fill overrides this location and size at layout time; the browser takes
            ' whatever space the Top-docked toolbar leaves.
            Me.webBrowser1.Location = New System.Drawing.Point(0, 25)
            Me.webBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
            Me.webBrowser1.Name = "webBrowser1"
            ' Script error dialogs appear only when the item asks to display script errors.
            Me.webBrowser1.ScriptErrorsSuppressed = Not BrowserTabItem.DisplayScriptErrors
            Me.webBrowser1.Size = New System.Drawing.Size(784, 442)
            Me.webBrowser1.TabIndex = 0
            ' Starting on about:blank gives Init a document to write into. refreshCurrentPage
            ' treats this address as "no real page loaded yet".
            Me.webBrowser1.Url = New System.Uri("about:blank", System.UriKind.Absolute)
            ' 
            ' ToolStripMenu
            ' 
            Me.toolStripMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem(10) {Me.buttonReload, Me.buttonStop, Me.ToolStripSeparator1, Me.buttonBack, Me.buttonForward, 
                Me.ToolStripSeparator2, Me.buttonPrintPreview, Me.buttonFullview, Me.buttonTileView, Me.ToolStripSeparator3, 
                Me.labelURL})
            Me.toolStripMenu.Name = "ToolStripMenu"
            Me.toolStripMenu.Text = "ToolStripMenu"
            Me.toolStripMenu.TabIndex = 1
            Me.toolStripMenu.Dock = System.Windows.Forms.DockStyle.Top
            ' 
            ' buttonReload
            ' 
            Me.buttonReload.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
            Me.buttonReload.Name = "ButtonReload"
            ' DisplayStyle Image hides this text on the button, so the formatted text, including
            ' the module display name, surfaces as the tooltip.
            Me.buttonReload.Text = String.Format(ResBrowserTab.txtRefreshBrowserTab, MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.BrowserTab))
            Me.buttonReload.Image = ResBrowserTab.Refresh
            ' 
            ' buttonBack
            ' 
            Me.buttonBack.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
            Me.buttonBack.Name = "ButtonBack"
            Me.buttonBack.Text = ResBrowserTab.txtBack
            Me.buttonBack.Image = ResBrowserTab.Left
            ' 
            ' buttonForward
            ' 
            Me.buttonForward.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
            Me.buttonForward.Name = "ButtonForward"
            Me.buttonForward.Text = ResBrowserTab.txtForward
            Me.buttonForward.Image = ResBrowserTab.Right
            ' 
            ' buttonPrintPreview
            ' 
            Me.buttonPrintPreview.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
            Me.buttonPrintPreview.Name = "ButtonPrintPreview"
            Me.buttonPrintPreview.Text = ResBrowserTab.txtPrintPreview
            Me.buttonPrintPreview.Image = ResBrowserTab.PrintPreview
            ' 
            ' buttonStop
            ' 
            Me.buttonStop.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
            Me.buttonStop.Name = "ButtonStop"
            Me.buttonStop.Text = ResBrowserTab.txtStop
            Me.buttonStop.Image = ResBrowserTab.IconStop
            ' 
            ' buttonFullview
            ' 
            Me.buttonFullview.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
            Me.buttonFullview.Name = "ButtonFullview"
            Me.buttonFullview.Text = ResBrowserTab.txtView
            Me.buttonFullview.ToolTipText = ResBrowserTab.txtToggleBetweenNormalAndMaxView
            Me.buttonFullview.Image = ResBrowserTab.SplittView
            ' 
            ' buttonTileView
            ' 
            Me.buttonTileView.CheckOnClick = True
            Me.buttonTileView.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
            Me.buttonTileView.Name = "ButtonTileview"
            Me.buttonTileView.Text = ResBrowserTab.txtTileView
            Me.buttonTileView.ToolTipText = ResBrowserTab.txtSwitchToTileViewInFileBrowserMode
            Me.buttonTileView.Image = ResBrowserTab.TileView
            ' 
            ' toolStripSeparator1
            ' 
            Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
            Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
            ' 
            ' toolStripSeparator2
            ' 
            Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
            Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
            ' 
            ' toolStripSeparator3
            ' 
            Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
            Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
            ' 
            ' labelURL
            ' 
            Me.labelURL.Name = "labelURL"
            Me.labelURL.Size = New System.Drawing.Size(56, 22)
            ' Stays empty until webBrowser1_Navigated fills in the loaded address.
            Me.labelURL.Text = ""
            ' 
            ' BrowserTabPage
            ' 
            Me.Name = Me.Title
            Me.Text = Me.Title
            
            ' Adding the Fill-docked browser before the Top-docked toolbar lets the toolbar claim
            ' its strip first and the browser fill the rest. Reversing the order would let the
            ' browser lie under the toolbar.
            Me.Controls.Add(Me.webBrowser1)
            Me.Controls.Add(Me.toolStripMenu)
            Me.toolStripMenu.ResumeLayout(False)
            Me.toolStripMenu.PerformLayout()
            Me.ResumeLayout(False)
            Me.PerformLayout()

            ' A new browser has no history, so both buttons start disabled. The CanGoBackChanged
            ' and CanGoForwardChanged handlers keep them current afterwards.
            refreshButtonBack()
            refreshButtonForward()
        End If
    End Sub

    ''' <summary>
    ''' refreshType 0 loads the URL, 1 refreshes the current page, and any other value loads the
    ''' URL. If the page has no parent, or the content is not visible, the request is only stored.
    ''' For example, refreshType 1 on a hidden tab sets lMustRefresh to 2, which VisibleChanged
    ''' later turns into refreshCurrentPage.
    ''' </summary>
    Public Sub RefreshBrowser(refreshType As Integer)
        Dim isTrying As Boolean = True

        m_oError.ClearError()

        Try
            If Me.Parent IsNot Nothing Then
                ' The empty branches let execution fall through to the Select. That happens when
                ' the browser exists and is visible, or in KI mode when the button exists; since
                ' isTrying is True, the button's visibility does not matter.
                If webBrowser1 IsNot Nothing AndAlso webBrowser1.Visible Then
                ElseIf m_bIsKIBrowserMode AndAlso buttonShowKIBrowser IsNot Nothing AndAlso (buttonShowKIBrowser.Visible Or isTrying) Then
                Else
                    Me.lMustRefresh = 1 + refreshType
                    Exit Sub
                End If

                ' Each case clears lMustRefresh before acting, so an earlier deferred request is
                ' dropped once an immediate one runs.
                Select Case refreshType
                    Case 0 ' Load current URL
                        Me.lMustRefresh = 0

                        ' In KI mode a command is sent only when the external process already runs
                        ' for this user. If it does not, nothing happens, and the user can start
                        ' it with buttonShowKIBrowser. TryRunKIBrowserCommand records any failure
                        ' in m_oError, and the failure is shown here.
                        If m_bIsKIBrowserMode Then
                            If IsKIBrowserRunning() Then
                                If Not TryRunKIBrowserCommand($"-b {URL} {GetViewArgumentForKIBrowser()}") Then
                                    m_oError.ShowError(MsgBoxStyle.Exclamation, Nothing)
                                End If

                                Exit Sub
                            End If
                        Else
                            loadCurrentURL()

                            Exit Sub
                        End If
                    Case 1 ' Refresh current page
                        Me.lMustRefresh = 0

                        If m_bIsKIBrowserMode Then
                            If IsKIBrowserRunning() Then
                                ' Same as case 0 but with the -r switch instead of -b; the URL and
                                ' the view name are passed as before.
                                If Not TryRunKIBrowserCommand($"-r {URL} {GetViewArgumentForKIBrowser()}") Then
                                    m_oError.ShowError(MsgBoxStyle.Exclamation, Nothing)
                                End If

                                Exit Sub
                            End If
                        Else
                            refreshCurrentPage()

                            Exit Sub
                        End If
                    Case Else
                        Me.lMustRefresh = 0
                        loadCurrentURL()
                        Exit Sub
                End Select
            Else
                Me.lMustRefresh = 1 + refreshType
                Exit Sub
            End If
        Catch ex As Exception
            m_oError.SetError(ex, ResBrowserTab.errWhileRefreshing)
            m_oError.ShowError(MsgBoxStyle.Exclamation, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Falls die URL bereits eine Seite im Browser ist wird die Seite neu geladen ansonst wird die Url aufgerufen
    ''' </summary>
    Public Sub refreshCurrentPage()
        m_oError.ClearError()

        ' Paired with the decrement at the end of the method. Init, the busy wait and the DoEvents
        ' below can run this method again from queued messages, and the counter lets those nested
        ' runs skip navigation.
        m_lRefreshPageCounter += 1
        ' "No real page" means the Url is Nothing, empty, or about:blank, compared
        ' case-insensitively. In that case a placeholder document with the title, the address and
        ' a loading note is written, and then the stored URL is opened.
        If (Me.webBrowser1.Url Is Nothing) OrElse Me.webBrowser1.Url.ToString = String.Empty OrElse (String.Compare(Me.webBrowser1.Url.ToString, ResBrowserTab.constURLAboutBlank, True) = 0) Then
            If Me.Init(String.Format(ResBrowserTab.txtBrowserTabTitle, MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.BrowserTab), Me.Name)) Then
                Me.AddParagraph(String.Format(ResBrowserTab.txtAddress, Me.URL))
                Me.AddParagraph(ResBrowserTab.txtLoadingPage)
            End If
            Try
                Me.webBrowser1.Navigate(Me.URL)
            Catch ex As Exception
                m_oError.SetError(ex, ResBrowserTab.errWhileNavigating)
                m_oError.ShowError(MsgBoxStyle.Exclamation, Nothing)
            End Try
        Else
            ' IndexOf returning 0 means the lower-cased address starts with the protocol constant.
            ' Such pages are re-navigated rather than refreshed with Refresh.
            If Me.webBrowser1.Url.ToString.ToLower.IndexOf(ResBrowserTab.constKundenInfoProtocolName) = 0 Then
                '--- KI-Browser
                Dim myURL As String = Me.URL
                ' Prefers the address the document actually shows, so a reload keeps the page the
                ' user moved to. It falls back to Me.URL when there is no document or the document
                ' is about:blank.
                If Not Me.webBrowser1.Document Is Nothing AndAlso Not Me.webBrowser1.Document.Url Is Nothing AndAlso
                    String.Compare(Me.webBrowser1.Document.Url.AbsoluteUri, ResBrowserTab.constURLAboutBlank, True) <> 0 Then
                    myURL = Me.webBrowser1.Document.Url.AbsoluteUri
                End If
                ' A busy browser is stopped and given 300 ms with pumped messages. If it is still
                ' busy, only a status message carrying the nesting count is shown, and this call
                ' does not navigate.
                If Me.webBrowser1.IsBusy Then
                    Me.webBrowser1.Stop()
                    Application.DoEvents()
                    Threading.Thread.Sleep(300)
                    If Me.webBrowser1.IsBusy Then
                        Me.m_oActApp.StatusBar.Panels(1).Text = String.Format(ResBrowserTab.msgBrowserTabXIsBusy, MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.BrowserTab), Me.Name) & " " & CStr(m_lRefreshPageCounter)
                    End If
                Else
                    ' Only the outermost call rebuilds the placeholder document. Nested calls just
                    ' append the address and loading lines to it.
                    If m_lRefreshPageCounter = 1 Then
                        If Me.Init(String.Format(ResBrowserTab.txtBrowserTabTitle, MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.BrowserTab), Me.Name)) Then
                            Threading.Thread.Sleep(300)
                        End If
                    End If
                    Me.AddParagraph(String.Format(ResBrowserTab.txtAddress, Me.URL))
                    Me.AddParagraph(ResBrowserTab.txtLoadingPage)
                    Application.DoEvents()
                    ' Nested calls, where the counter is above 1, return without navigating, so
                    ' the page is requested once per outermost refresh.
                    If m_lRefreshPageCounter <= 1 Then
                        Try
                            Me.webBrowser1.Navigate(myURL)
                        Catch ex As Exception
                            m_oError.SetError(ex, ResBrowserTab.errWhileRefreshing)
                            m_oError.ShowError(MsgBoxStyle.Exclamation, Nothing)
                        End Try
                    End If
                End If
            Else
                ' Every other address uses the browser's own Refresh, which reloads the current
                ' document without going through Me.URL.
                Try
                    Me.webBrowser1.Refresh()
                Catch ex As Exception
                    m_oError.SetError(ex, ResBrowserTab.errWhileRefreshing)
                    m_oError.ShowError(MsgBoxStyle.Exclamation, Nothing)
                End Try
            End If
        End If
        m_lRefreshPageCounter -= 1
    End Sub

    ''' <summary>
    ''' Ruft die festgelegte URL auf
    ''' </summary>
    Public Sub loadCurrentURL()
        m_oError.ClearError()

        ' Unlike refreshCurrentPage, this always opens the stored URL and ignores the page the
        ' browser currently shows.
        Dim myURL As String = URL
        m_lLoadCurrentURLCounter += 1
        ' A call made while another run is still inside this method does nothing except adjust the
        ' counter.
        If m_lLoadCurrentURLCounter <= 1 Then
            ' Same stop, wait and status message handling as refreshCurrentPage. When the browser
            ' stays busy, nothing is loaded in this call.
            If Me.webBrowser1.IsBusy Then
                Me.webBrowser1.Stop()
                Application.DoEvents()
                Threading.Thread.Sleep(300)
                If Me.webBrowser1.IsBusy Then
                    Me.m_oActApp.StatusBar.Panels(1).Text = String.Format(ResBrowserTab.msgBrowserTabXIsBusy, MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.BrowserTab), Me.Name) & " " & CStr(m_lLoadCurrentURLCounter)
                End If
            Else
                ' The placeholder lists the loading note before the address, the reverse of
                ' refreshCurrentPage. It is written only when Init succeeds, but navigation is
                ' attempted either way.
                If Me.Init(String.Format(ResBrowserTab.txtBrowserTabTitle, MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.BrowserTab), Me.Name)) Then
                    Me.AddParagraph(ResBrowserTab.txtLoadingPage)
                    Me.AddParagraph(String.Format(ResBrowserTab.txtAddress, myURL))
                End If
                Try
                    Me.webBrowser1.Navigate(myURL)
                Catch ex As Exception
                    m_oError.SetError(ex, ResBrowserTab.errWhileNavigating)
                    m_oError.ShowError(MsgBoxStyle.Exclamation, Nothing)
                End Try
            End If
        End If
        m_lLoadCurrentURLCounter -= 1
    End Sub

    ''' <summary>
    ''' Titel des Registers
    ''' </summary>
    Public Property TabText() As String
        Get
            ' Reads the text the base TabPage shows, which the setter keeps equal to Title.
            Return MyBase.Text
        End Get
        Set(ByVal value As String)
            ' Title is updated first so that Title and the shown tab text stay the same value.
            Me.Title = value
            MyBase.Text = Me.Title
        End Set
    End Property

    ''' <summary>
    ''' Gibt einen Fehler beim laden im Browserfenster aus
    ''' </summary>
    ''' <param name="sTitle">Titel des Textes</param>
    ''' <param name="sError">Fehlertext</param>
    ''' <param name="sText">Text</param>
    Public Sub displayError(sTitle As String, sError As String, sText() As String)

        ' The page is written only on the browser's own thread. From any other thread, the title,
        ' the True InvokeRequired flag and the text lines go to the event log as a warning, and
        ' sError is left out of that log entry.
        If Not Me.webBrowser1.InvokeRequired Then
            ' If Init cannot produce a document, for example after KillBrowser, the error is not
            ' shown at all.
            If Not Me.Init(sTitle) Then
                Exit Sub
            End If
            ' An empty or missing sError adds no paragraph, while each line of sText becomes its
            ' own paragraph.
            If Not sError Is Nothing AndAlso sError <> String.Empty Then
                Me.AddParagraph(sError)
            End If
            For Each line As String In sText
                Me.AddParagraph(line)
            Next
        Else
            Dim builder As New System.Text.StringBuilder
            builder.AppendLine(sTitle & " (" & Me.webBrowser1.InvokeRequired & ")")
            For Each line As String In sText
                builder.AppendLine(line)
            Next
            MSGlobal.WriteACTEventLog(Diagnostics.EventLogEntryType.Warning, builder.ToString, Nothing)
        End If
    End Sub

#Region " Dokumenten-Hilfsmethoden "

    ''' <summary>
    ''' Initialisiert ein Dokument im Browserfenster
    ''' </summary>
    ''' <param name="Title">Titelzeile des zu erstellenden Dokuments</param>
    ''' <returns>OK oder Fehler</returns>
    Public Function Init(ByVal Title As String) As Boolean
        ' Returns False if there is no browser, if no document could be obtained, or after any
        ' exception, which is first shown in a message box. True means m_oDoc now holds a fresh
        ' page that AddParagraph can extend.
        Dim bRet As Boolean = False
        Dim iCount As Integer
        Try
            If Me.webBrowser1 Is Nothing Then
                Return bRet
            End If
            ' Without a document, it navigates to about:blank and polls while the browser is busy.
            ' The poll runs at most 30 times 100 ms, about three seconds, with messages pumped so
            ' the load can progress.
            If Me.webBrowser1.Document Is Nothing Then
                Me.webBrowser1.Navigate(ResBrowserTab.constURLAboutBlank)
                iCount = 0
                While Me.webBrowser1.IsBusy And iCount < 30
                    Threading.Thread.Sleep(100)
                    Application.DoEvents()
                    iCount += 1
                End While
                If Me.webBrowser1.Document Is Nothing Then
                    Return bRet
                End If
            End If
            '--- Referenz auf ACT übergeben
            If (Me.webBrowser1.ObjectForScripting Is Nothing) And Not (m_oActApp Is Nothing) Then
                Try
                    Me.m_oActRemote = New DalraRel.ACTRemote.Remote.ACTApp(Me.m_oActApp)
                    Me.webBrowser1.ObjectForScripting = New DalraRel.ACTRemote.IECom.ACTApp(Me.m_oActRemote)
                Catch ex As Exception
                    m_oError.SetError(ex, ResBrowserTab.errAnErrorOccurredWhileInitializeBrowserTabXIEComObject, Title)
                    m_oError.ShowError(MsgBoxStyle.Exclamation, Nothing)
                End Try
            End If
            '--- Dokument einfügen
            Me.m_oDoc = Me.webBrowser1.Document.OpenNew(False)
            Application.DoEvents()
            Me.m_oDoc.Write("<head><meta http-equiv=""content-type"" content=""text/html; charset=UTF-8"">")
            Me.m_oDoc.Write("<title>" & Title & "</title>")
            Me.m_oDoc.Write("<style><!--")
            Me.m_oDoc.Write("body,td,a,p,.h{font-family: Arial, Helvetica, sans-serif; font-size: 12px;}")
            Me.m_oDoc.Write(".h{font-size: 20px;}")
            Me.m_oDoc.Write("q{color:#0000cc;}")
            Me.m_oDoc.Write("//-->")
            Me.m_oDoc.Write("</style>")
            Me.m_oDoc.Write("<body>")
            Me.m_oDoc.Write("<p class='h'>" & System.Web.HttpUtility.HtmlEncode(Title) & "</p>")
            Me.m_oDoc.Write("</body>")
            ' The short sleep and DoEvents let the written document form its Body before callers
            ' append paragraphs to it.
            Threading.Thread.Sleep(100)
            Application.DoEvents()
        Catch e As Exception
            MsgBox(e.ToString, MsgBoxStyle.Exclamation, "BrowserTab.Init")
            Return bRet
        End Try
        bRet = True
        Return bRet
    End Function

    ''' <summary>
    ''' löscht alle Einträge aus dem BrowserFenster füt Intranet-Modus
    ''' </summary>
    Public Sub ClearBody()
        ' Does nothing until Init has produced a document with a body.
        If Me.m_oDoc Is Nothing Then Exit Sub
        If Me.m_oDoc.Body Is Nothing Then Exit Sub
        Me.m_oDoc.Body.InnerHtml = String.Empty
    End Sub

    ''' <summary>
    ''' Fügt einen Text als Absatz an das aktuelle Dokument im Browserfenster an
    ''' </summary>
    ''' <param name="Text">Absatz</param>
    Public Sub AddParagraph(ByVal Text As String)
        If Me.m_oDoc Is Nothing Then Exit Sub
        If Me.m_oDoc.Body Is Nothing Then Exit Sub
        ' Appends by rebuilding the whole body HTML. The text is HTML-encoded first and only then
        ' has its CRLF pairs turned into <br />, so the tags survive. For example, "a<b" & CrLf &
        ' "c" becomes "<p>a&lt;b<br />c</p>". A lone LF is left as is.
        Me.m_oDoc.Body.InnerHtml = Me.m_oDoc.Body.InnerHtml & "<p>" & System.Web.HttpUtility.HtmlEncode(Text).Replace(ControlChars.CrLf, "<br />") & "</p>"
    End Sub

    ''' <summary>
    ''' Fügt einen Text als Absatz an der 1. Stelle des aktuelle Dokumentes in Browserfenster an
    ''' </summary>
    ''' <param name="Text">Absatz</param>
    Public Sub PrependParagraph(ByVal Text As String)
        If Me.m_oDoc Is Nothing Then Exit Sub
        ' The new paragraph goes in front of everything, including the title heading that Init
        ' wrote.
        Me.m_oDoc.Body.InnerHtml = "<p>" & System.Web.HttpUtility.HtmlEncode(Text).Replace(ControlChars.CrLf, "<br />") & "</p>" & Me.m_oDoc.Body.InnerHtml
    End Sub

#End Region

    Public Sub Clear()
        ' Empties the body of the document written by Init. Without such a document it returns at
        ' once.
        If Me.m_oDoc Is Nothing Then Exit Sub
        Me.m_oDoc.Body.InnerHtml = String.Empty
    End Sub

    Public Sub KillBrowser()
        Try
            If Not Me.webBrowser1 Is Nothing Then
                ' The ActiveX instance's finalizer is suppressed before the control is disposed.
                ' Afterwards webBrowser1 is Nothing, so Init returns False and the toolbar
                ' handlers no longer have a browser.
                Dim oOCX As Object = Me.webBrowser1.ActiveXInstance
                If Not oOCX Is Nothing Then
                    GC.SuppressFinalize(oOCX)
                End If
                Me.webBrowser1.Dispose()
                Me.webBrowser1 = Nothing
                Application.DoEvents()
            End If
        Catch ex As Exception
            m_oError.SetError(ex, ResBrowserTab.errAnErrorOccurredWhileRemovingBrowserTabX, Me.Title)
            m_oError.ShowError(MsgBoxStyle.Exclamation, Nothing)
        End Try
    End Sub

    Public Function IsKIBrowserRunning() As Boolean
        ' Matches by executable name and by the current user name alone; the domain is not
        ' compared.
        Return IsProcessRunning("KI4Browser.exe", Environment.UserName)
    End Function

    ''' <summary>
    ''' Returns True only after the process was started. A missing file or a start failure leaves
    ''' the error in m_oError and returns False, and the caller decides whether to show it. Using
    ''' disposes only the Process object right away; the started program keeps running.
    ''' </summary>
    Public Function TryRunKIBrowserCommand(sCommand As String) As Boolean
        Dim bResult As Boolean = False
        Dim sPathAndFileName As String

        m_oError.ClearError()

        ' A 64-bit process looks under the x86 common program files folder, a 32-bit one under the
        ' regular common program files folder. The vendor subfolder and the executable name are
        ' added to either.
        If MSGlobal.IsCurrentProcess64Bit Then
            sPathAndFileName = System.IO.Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFilesX86), "DalraRel")
        Else
            sPathAndFileName = System.IO.Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFiles), "DalraRel")
        End If
        sPathAndFileName = System.IO.Path.Combine(sPathAndFileName, "KI4Browser.exe")
        If Not System.IO.File.Exists(sPathAndFileName) Then
            m_oError.SetError(ResBrowserTab.errUnableToFindFileX, sPathAndFileName)
        Else
            Try
                Using oProcess As System.Diagnostics.Process = System.Diagnostics.Process.Start(sPathAndFileName, sCommand)
                End Using
            Catch ex As Exception
                m_oError.SetError(ex, ResBrowserTab.errAnErrorOccurredWhileExecutingKIBrowser)
                '--- An der ACT-Oberfläche die Fehlermeldung anzeigen
                Exit Function
            End Try

            bResult = True
        End If

        Return bResult
    End Function

    Private Function IsProcessRunning(sProcessName As String, sUserName As String) As Boolean
        ' The doubled quotes yield literal quotes, so a name such as x.exe produces the WQL
        ' condition Name="x.exe".
        Dim sWhereClause As String = $"Name=""{sProcessName}"""
        Return GetProcesssID(sWhereClause, sUserName) <> 0
    End Function

    Private Function GetProcesssID(sWhereClause As String, sUserName As String) As Integer
        ' Returns the first matching process ID whose owner name equals sUserName, ignoring case.
        ' It returns 0 when the query fails or nothing matches, and IsProcessRunning relies on
        ' that 0.
        Dim sWMIQuery As String = $"select Handle,ProcessId from Win32_Process where {sWhereClause}"
        Using moc As System.Management.ManagementObjectCollection = GetResultFromWMIQuery(sWMIQuery)
        If moc Is Nothing Then Return 0

        ' Three slots receive GetOwner's output arguments: index 0 gets the user name and index 1
        ' the domain.
        Dim sProperty(2) As String
        For Each moj As System.Management.ManagementObject In moc
            ' Each management object is disposed after it is checked, including the one whose ID
            ' is returned.
            Using moj
            Try
                Call moj.InvokeMethod("GetOwner", sProperty)
            Catch ex As Exception
                MsgBox("Fehler bei Methode GetProcessID (GetOwner):" & ControlChars.CrLf & ex.Message, MsgBoxStyle.Exclamation)
            End Try
            If sProperty(0) Is Nothing Then sProperty(0) = String.Empty
            If sProperty(1) Is Nothing Then sProperty(1) = String.Empty
            '--- Input vergleich, ob der Process dem User gehört
            If ((sProperty(0).ToLower = sUserName.ToLower) And (sProperty(0).Length > 0)) Then
                Return Convert.ToInt32(moj.GetPropertyValue("ProcessId"))
            End If
            End Using
        Next
        End Using
        Return 0
    End Function

    ''' <summary>
    ''' Returns Nothing when WMI cannot be used; GetProcesssID treats that as "no process". Creating
    ''' the scope is retried without asking, while a failed query asks the user whether to retry.
    ''' </summary>
    Private Function GetResultFromWMIQuery(WMIQuery As String) As System.Management.ManagementObjectCollection
        Dim objectMOC As System.Management.ManagementObjectCollection
        Dim errCount As Integer = 0
        Dim connectionOptions As System.Management.ConnectionOptions

        Try
            connectionOptions = New System.Management.ConnectionOptions
        Catch ex As Exception
            MsgBox("Das WMI-Objekt ConnectionOptions konnte nicht erstellt werden." & ControlChars.CrLf & ex.Message, MsgBoxStyle.Exclamation)
            Return Nothing
        End Try

        If connectionOptions Is Nothing Then
            MsgBox("Das WMI-Objekt ConnectionOptions konnte nicht erstellt werden (Nothing).", MsgBoxStyle.Exclamation)
            Return Nothing
        End If

        Do
            ' Every attempt, retries included, starts with a 100 ms pause.
            System.Threading.Thread.Sleep(100)
            Dim mScope As System.Management.ManagementScope
            Try
                mScope = New System.Management.ManagementScope("\\localhost", connectionOptions)
            Catch ex As Exception
                ' The first five scope failures retry silently. The sixth shows a message and
                ' gives up, so there are at most six attempts.
                errCount += 1
                If errCount > 5 Then
                    MsgBox("Das WMI-Objekt ManagmentScope konnte nicht erstellt werden." & ControlChars.CrLf & ex.Message, MsgBoxStyle.Exclamation)
                    Return Nothing

                Else
                    Continue Do
                End If
            End Try

            Try
                ' New Query with Name instead of ProcessID
                Dim query = New System.Management.ObjectQuery(WMIQuery)
                Using searcher As System.Management.ManagementObjectSearcher = New System.Management.ManagementObjectSearcher(mScope, query)
                    System.Threading.Thread.Sleep(100)
                    objectMOC = searcher.Get()
                End Using
            Catch ex As Exception
                ' Answering Yes restarts the loop with a new scope, and there is no limit on how
                ' often. Answering No returns Nothing.
                If MsgBox(String.Format("Es ist ein Fehler bei der WMI-Abfrage '{0}' aufgetreten.", WMIQuery) & ControlChars.CrLf & ex.Message & ControlChars.CrLf & "Soll die Systemabfrage wiederholt werden?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    Continue Do
                Else
                    Return Nothing
                End If
            End Try
            ' Reached only after the query succeeded; it leaves the loop with the collection that
            ' the caller disposes.
            Exit Do
        Loop

        Return objectMOC
    End Function

#Region " Interne Routinen "

    Private Sub buttonReload_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles buttonReload.Click
        ' The page itself does not reload here; a subscriber to ReloadClicked decides what to do.
        ' The event arguments are Nothing.
        RaiseEvent ReloadClicked(Me, Nothing)
    End Sub

    Private Sub buttonBack_Click(sender As Object, e As EventArgs) Handles buttonBack.Click
        Me.webBrowser1.GoBack()
    End Sub

    Private Sub buttonForward_Click(sender As Object, e As EventArgs) Handles buttonForward.Click
        Me.webBrowser1.GoForward()
    End Sub

    Private Sub buttonPrintPreview_Click(sender As Object, e As EventArgs) Handles buttonPrintPreview.Click
        Me.webBrowser1.ShowPrintPreviewDialog()
    End Sub

    Private Sub buttonStop_Click(sender As Object, e As EventArgs) Handles buttonStop.Click
        Me.webBrowser1.Stop()
        ' Stays disabled until the next Navigating event enables it again.
        buttonStop.Enabled = False
    End Sub

    Private Sub buttonFullview_Click(sender As Object, e As EventArgs) Handles buttonFullview.Click
        toggleFullview(e)
    End Sub

    Private Sub buttonTileview_Click(sender As Object, e As EventArgs) Handles buttonTileView.Click
        SetFileExplorerView()
    End Sub

    Private Sub toolStripMenu_DoubleClick(sender As Object, e As EventArgs) Handles toolStripMenu.DoubleClick
        ' Double-clicking the toolbar does the same as the full-view button.
        toggleFullview(e)
    End Sub

    ''' <summary>
    ''' Walks up the parent chain to the first known detail view, identified by full type name, and
    ''' reads its splitter field by name through Reflect. Themed splitters toggle themselves. The
    ''' opportunity split container is collapsed to Panel1MinSize or restored to its saved distance.
    ''' For example, a distance of 300 with a minimum of 25 saves 300 and sets 25; the next toggle
    ''' sees 25 and restores 300. Unknown hosts and any exceptions leave the layout unchanged.
    ''' </summary>
    Private Sub toggleFullview(e As EventArgs)
        Try
            Dim current As Control = Me
            While current IsNot Nothing
                Select Case current.GetType().FullName
                    Case "Act.UI.ContactViews.ContactDetailView"
                        Dim spliter As Object = Reflect.GetObject(current, "split", False)
                        Dim thsplit As Widgets.ThemedSplitter = TryCast(spliter, Widgets.ThemedSplitter)
                        If (thsplit Is Nothing) Then
                            Return
                        End If
                        thsplit.ToggleMinMaxPosition()
                        Return

                    Case "Act.UI.Groups.Views.GroupDetailView", "Act.UI.Companies.Views.CompanyDetailView"
                        Dim spliter As Object = Reflect.GetObject(current, "splitter1", False)
                        Dim thsplit As Widgets.ThemedSplitter = TryCast(spliter, Widgets.ThemedSplitter)
                        If (thsplit Is Nothing) Then
                            Return
                        End If
                        thsplit.ToggleMinMaxPosition()
                        Return

                    Case "Act.UI.OpportunityView.OpportunityDetailView"
                        Dim spliter As Object = Reflect.GetObject(current, "splitter", False)
                        Dim thcont As Widgets.ThemedSplitContainer = TryCast(spliter, Widgets.ThemedSplitContainer)
                        If (thcont Is Nothing) Then
                            Return
                        End If
                        Dim sizeSMALL As Integer = thcont.Panel1MinSize
                        Dim sizeCURRENT As Integer = thcont.SplitterDistance
                        If (sizeSMALL <> sizeCURRENT) Then
                            oldSplitterPos = sizeCURRENT
                            thcont.SplitterDistance = sizeSMALL
                        Else
                            thcont.SplitterDistance = oldSplitterPos
                        End If
                        Return

                End Select
                current = current.Parent
            End While
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Called from SizeChanged, because toggling the host splitter resizes this page. The image
    ''' shows the state the next click will switch to.
    ''' </summary>
    Private Sub refeshButtonFullview()
        If buttonFullview Is Nothing Then
            Return
        End If
        If isFullview() Then
            buttonFullview.Image = ResBrowserTab.SplittView
        Else
            buttonFullview.Image = ResBrowserTab.MaxView
        End If
    End Sub

    ''' <summary>
    ''' Uses the same parent walk and field names as toggleFullview. A ThemedSplitter counts as full
    ''' view when AtTop is set; a split container counts as full view when its distance equals
    ''' Panel1MinSize. If no known view is found, the function ends without a Return and yields
    ''' False.
    ''' </summary>
    Private Function isFullview() As Boolean
        Dim current As Control = Me
        While current IsNot Nothing
            Select Case current.GetType().FullName
                Case "Act.UI.ContactViews.ContactDetailView"
                    Dim splitter As Object = Reflect.GetObject(current, "split", False)
                    Dim thsplit As Widgets.ThemedSplitter = TryCast(splitter, Widgets.ThemedSplitter)
                    If (thsplit Is Nothing) Then
                        Return False
                    End If
                    Return thsplit.AtTop

                Case "Act.UI.Groups.Views.GroupDetailView", "Act.UI.Companies.Views.CompanyDetailView"
                    Dim splitter As Object = Reflect.GetObject(current, "splitter1", False)
                    Dim thsplit As Widgets.ThemedSplitter = TryCast(splitter, Widgets.ThemedSplitter)
                    If (thsplit Is Nothing) Then
                        Return False
                    End If
                    Return thsplit.AtTop

                Case "Act.UI.OpportunityView.OpportunityDetailView"
                    Dim splitter As Object = Reflect.GetObject(current, "splitter", False)
                    Dim thsplit As Widgets.ThemedSplitContainer = TryCast(splitter, Widgets.ThemedSplitContainer)
                    If (thsplit Is Nothing) Then
                        Return False
                    End If
                    Dim sizeSMALL As Integer = thsplit.Panel1MinSize
                    Dim sizeCURRENT As Integer = thsplit.SplitterDistance
                    If (sizeSMALL <> sizeCURRENT) Then
                        Return False
                    End If
                    Return True

            End Select
            current = current.Parent
        End While
    End Function

    Private Sub webBrowser1_CanGoBackChanged(sender As Object, e As EventArgs) Handles webBrowser1.CanGoBackChanged
        refreshButtonBack()
    End Sub

    Private Sub webBrowser1_CanGoForwardChanged(sender As Object, e As EventArgs) Handles webBrowser1.CanGoForwardChanged
        refreshButtonForward()
    End Sub

    Private Sub refreshButtonBack()
        ' Also called from the constructor, before any navigation, so both back and forward start
        ' out matching an empty history.
        If (webBrowser1.CanGoBack) Then
            buttonBack.Enabled = True
        Else
            buttonBack.Enabled = False
        End If
    End Sub

    Private Sub refreshButtonForward()
        If (webBrowser1.CanGoForward) Then
            buttonForward.Enabled = True
        Else
            buttonForward.Enabled = False
        End If
    End Sub

    Private Sub webBrowser1_Navigating(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs) Handles webBrowser1.Navigating
        Try
            ' Enabled for the duration of the load; Navigated and the Stop button disable it
            ' again.
            buttonStop.Enabled = True
            ' Inside refreshCurrentPage the nesting count is placed before the text. For example,
            ' a count of 1 gives "1. " followed by the formatted browse message. Panel index 1 is
            ' the second status bar panel.
            If m_lRefreshPageCounter > 0 Then
                Me.m_oActApp.StatusBar.Panels(1).Text = (m_lRefreshPageCounter.ToString & ". " & String.Format(ResBrowserTab.txtBrowseURL, e.Url.AbsoluteUri))
            Else
                Me.m_oActApp.StatusBar.Panels(1).Text = String.Format(ResBrowserTab.txtBrowseURL, e.Url.AbsoluteUri)
            End If
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Exclamation, "webBrowser1_Navigating")
        End Try
    End Sub

    Private Sub webBrowser1_Navigated(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatedEventArgs) Handles webBrowser1.Navigated
        Try
            buttonStop.Enabled = False
            Me.m_oActApp.StatusBar.Panels(1).Text = ResBrowserTab.txtReady
            If Me.webBrowser1.Url Is Nothing Then
                ' The page's own ToolTipText follows the loaded address and falls back to the
                ' stored URL when the browser reports none.
                ToolTipText = URL
                ' A ToolStripLabel treats a single & as a mnemonic marker, so each & is doubled to
                ' show it. For example, "a=1&b=2" becomes "a=1&&b=2" and displays with one &.
                labelURL.Text = URL.Replace("&", "&&")
                labelURL.ToolTipText = URL
            Else
                ToolTipText = webBrowser1.Url.AbsoluteUri
                labelURL.Text = webBrowser1.Url.AbsoluteUri.Replace("&", "&&")
                labelURL.ToolTipText = webBrowser1.Url.AbsoluteUri
            End If

            ' Reapplies the tiles or details choice after every load, since a newly opened folder
            ' page starts with its own view.
            SetFileExplorerView()
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Exclamation, "webBrowser1_Navigated")
        End Try
    End Sub

    Private Sub webBrowser1_VisibleChanged(sender As Object, e As EventArgs) Handles webBrowser1.VisibleChanged
        Try
            ' Deferred refreshes run only while bVisibleEventEnabled is set and the browser has
            ' just become visible. lMustRefresh is reset before the call, so a visibility change
            ' that occurs during loading does not repeat the request.
            If bVisibleEventEnabled Then
                If Me.webBrowser1.Visible AndAlso (Me.lMustRefresh <> 0) Then
                    Select Case Me.lMustRefresh
                        Case 1 ' Load current URL
                            Me.lMustRefresh = 0
                            Me.loadCurrentURL()
                        Case 2 ' Refresh current page
                            Me.lMustRefresh = 0
                            Me.refreshCurrentPage()
                        Case Else ' Unknown
                            Me.lMustRefresh = 0
                            Me.loadCurrentURL()
                    End Select
                End If
            End If
        Catch ex As Exception
            m_oError.SetError(ex, ResBrowserTab.errAnErrorOccurredWhileVisibilityChanged)
            m_oError.ShowError(MsgBoxStyle.Exclamation, Nothing)
        End Try
    End Sub

    Private Sub BrowserTabPage_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        refeshButtonFullview()
    End Sub

    Private Sub buttonShowKIBrowser_Click(sender As Object, e As EventArgs) Handles buttonShowKIBrowser.Click
        ' Unlike RefreshBrowser, this starts the executable with -b whether or not it is already
        ' running.
        If Not TryRunKIBrowserCommand($"-b {URL} {GetViewArgumentForKIBrowser()}") Then
            m_oError.ShowError(MsgBoxStyle.Exclamation, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Checks exactly three levels up the parent chain for an IView and maps the four detail view
    ''' interfaces to fixed names. Anything else yields an empty string, so the command line then
    ''' ends with a trailing space. For example, a contact detail view gives "-b &lt;URL&gt;
    ''' contactdetailview".
    ''' </summary>
    Private Function GetViewArgumentForKIBrowser() As String
        Dim sViewName As String = String.Empty

        If (Me.Parent IsNot Nothing) AndAlso (Me.Parent.Parent IsNot Nothing) AndAlso (Me.Parent.Parent.Parent IsNot Nothing) AndAlso TypeOf Me.Parent.Parent.Parent Is IView Then
            Dim sourceView As IView = DirectCast(Me.Parent.Parent.Parent, IView)

            Select Case True
                Case TypeOf sourceView Is IContactDetailView
                    sViewName = "contactdetailview"
                Case TypeOf sourceView Is ICompanyDetailView
                    sViewName = "companydetailview"
                Case TypeOf sourceView Is IGroupDetailView
                    sViewName = "groupdetailview"
                Case TypeOf sourceView Is IOpportunityDetailView
                    sViewName = "opportunitydetailview"
            End Select
        End If

        Return sViewName
    End Function

    Private Sub SetFileExplorerView()
        ' The file: test runs on the label text. That text only has its & signs doubled, so the
        ' prefix test is unaffected. Other addresses are left alone.
        If labelURL.Text.ToLower().StartsWith("file:") Then
            Dim sErrorMsg As String = String.Empty

            If buttonTileView.Checked Then
                ' A failure to set the view is only logged as a warning with the message
                ' FileExplorer returned; the user sees nothing.
                If Not FileExplorer.TrySetViewInFileExplorer(webBrowser1, FileExplorer.enmODMView.Tiles, sErrorMsg) Then
                    ActGlobal.WriteToACTEventLog("SybeVel - BrowserTab", EventLogEntryType.Warning, sErrorMsg)
                End If
            Else
                If Not FileExplorer.TrySetViewInFileExplorer(webBrowser1, FileExplorer.enmODMView.Detail, sErrorMsg) Then
                    ActGlobal.WriteToACTEventLog("SybeVel - BrowserTab", EventLogEntryType.Warning, sErrorMsg)
                End If
            End If
        End If
    End Sub

#End Region

End Class
End Namespace
