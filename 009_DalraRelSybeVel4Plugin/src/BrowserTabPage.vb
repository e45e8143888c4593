' Shows a web page inside a tab page of the host window: a WebBrowser fills the tab below a
' toolbar with reload, back, forward, print preview, stop and view-toggle buttons. Callers ask for
' a refresh through RefreshBrowser. When the tab has no parent or the browser is hidden, the
' request is stored in lMustRefresh and carried out later by the VisibleChanged handler, but only
' while bVisibleEventEnabled is set. Before navigating, Init writes a small status page (a loading
' notice and the address) into the current document, which AddParagraph, AddParagraph2 and Clear
' then edit. The small ComboItem class pairs display text with a value.
Imports Act.UI

Public Class BrowserTabPage
    Inherits TabPage
    Private WithEvents oActApp As ActApplication
    Public Title As String
    Public URL As String
    Public Event ReloadClicked(sender As Object, e As EventArgs)
    Public Event StatusChanged(sender As Object, Status As String)
    ''' <summary>
    ''' Set by the owner; while False, becoming visible never runs a pending refresh.
    ''' </summary>
    Public bVisibleEventEnabled As Boolean
    ''' <summary>
    ''' Pending refresh code: 0 means none, 1 means load URL, 2 means refresh the current page, and
    ''' any other value also loads URL.
    ''' </summary>
    Public lMustRefresh As Integer
    Private _BrowserTabItem As BrowserTabItem
    Private WithEvents webBrowser1 As System.Windows.Forms.WebBrowser
    Private WithEvents toolStripMenu As System.Windows.Forms.ToolStrip
    Private WithEvents buttonReload As System.Windows.Forms.ToolStripButton
    Private WithEvents buttonBack As System.Windows.Forms.ToolStripButton
    Private WithEvents buttonForward As System.Windows.Forms.ToolStripButton
    Private WithEvents buttonPrintPreview As System.Windows.Forms.ToolStripButton
    Private WithEvents buttonStop As System.Windows.Forms.ToolStripButton
    Private WithEvents buttonFullview As System.Windows.Forms.ToolStripButton


    ''' <summary>
    ''' The inverse of BrowserTabItem.DisplayScriptErrors becomes ScriptErrorsSuppressed, so script
    ''' error dialogs appear only when that setting asks for them.
    ''' </summary>
    Public Sub New(ByRef actApp As ActApplication, BrowserTabItem As BrowserTabItem, sTabName As String, sURL As String)
        oActApp = actApp
        Title = sTabName
        URL = sURL
        _BrowserTabItem = BrowserTabItem
        webBrowser1 = New WebBrowser
        toolStripMenu = New ToolStrip
        buttonReload = New ToolStripButton
        buttonBack = New ToolStripButton
        buttonForward = New ToolStripButton
        buttonPrintPreview = New ToolStripButton
        buttonStop = New ToolStripButton
        buttonFullview = New ToolStripButton
        ' Layout stays suspended while all controls are configured, and is resumed and performed
        ' once at the end of the constructor.
        toolStripMenu.SuspendLayout()
        SuspendLayout()

        webBrowser1.Dock = System.Windows.Forms.DockStyle.Fill
        webBrowser1.Location = New System.Drawing.Point(0, 25)
        webBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
        webBrowser1.Name = "webBrowser1"
        webBrowser1.ScriptErrorsSuppressed = Not BrowserTabItem.DisplayScriptErrors
        webBrowser1.Size = New System.Drawing.Size(784, 442)
        webBrowser1.TabIndex = 0
        ' Starting on about:blank makes the first refreshCurrentPage call do a full navigation to
        ' URL instead of a plain Refresh.
        webBrowser1.Url = New System.Uri("about:blank", System.UriKind.Absolute)

        '
        'toolStripMenu
        '
        toolStripMenu.Items.AddRange(New ToolStripItem() {buttonReload, buttonBack, buttonForward, buttonPrintPreview, buttonStop, buttonFullview})
        toolStripMenu.Name = "ToolStripMenu"
        toolStripMenu.Text = "ToolStripMenu"
        toolStripMenu.TabIndex = 1
        toolStripMenu.Dock = DockStyle.Top
        '
        'buttonReload
        '
        buttonReload.DisplayStyle = ToolStripItemDisplayStyle.Text
        buttonReload.Name = "ButtonReload"
        buttonReload.Text = "BrowserTab aktualisieren"
        '
        'buttonBack
        '
        buttonBack.DisplayStyle = ToolStripItemDisplayStyle.Text
        buttonBack.Name = "ButtonBack"
        buttonBack.Text = "Zurück"
        '
        'buttonForward
        '
        buttonForward.DisplayStyle = ToolStripItemDisplayStyle.Text
        buttonForward.Name = "ButtonForward"
        buttonForward.Text = "Vorwärts"
        '
        'buttonPrintPreview
        '
        buttonPrintPreview.DisplayStyle = ToolStripItemDisplayStyle.Text
        buttonPrintPreview.Name = "ButtonPrintPreview"
        buttonPrintPreview.Text = "Druckvorschau"
        '
        'buttonStop
        '
        buttonStop.DisplayStyle = ToolStripItemDisplayStyle.Text
        buttonStop.Name = "ButtonStop"
        buttonStop.Text = "Stop"
        '
        'buttonFullview
        '
        buttonFullview.DisplayStyle = ToolStripItemDisplayStyle.Text
        buttonFullview.Name = "ButtonFullview"
        buttonFullview.Text = "Ansicht"
        buttonFullview.ToolTipText = "Wechselt zwischen Groß- und Kleinansicht"


        Name = Title
        Text = Title
        ' The Fill-docked browser is added before the Top-docked toolbar, so the toolbar gets the
        ' top strip and the browser fills the rest below it.
        Controls.Add(webBrowser1)
        Controls.Add(toolStripMenu)
        toolStripMenu.ResumeLayout(False)
        toolStripMenu.PerformLayout()
        ResumeLayout(False)
        PerformLayout()
        ' No history exists yet, so this sets the initial enabled state of Back and Forward; later
        ' changes come from the CanGo…Changed handlers.
        refreshButtonBack()
        refreshButtonForward()
    End Sub
    ''' <summary>
    ''' refreshType 0 (or any value other than 1) reloads URL from scratch, and 1 refreshes the
    ''' current page. If the tab is not parented or not visible, 1 + refreshType is stored instead.
    ''' For example, refreshType 1 is stored as 2, and VisibleChanged later maps 2 to
    ''' refreshCurrentPage. A refreshType of -1 would be stored as 0, which queues nothing.
    ''' </summary>
    Public Sub RefreshBrowser(refreshType As Integer)
        Try
            If Not Me.Parent Is Nothing AndAlso webBrowser1.Visible Then
                Select Case refreshType
                    Case 0
                        lMustRefresh = 0
                        loadCurrentURL()
                        Exit Select
                    Case 1
                        lMustRefresh = 0
                        refreshCurrentPage()
                        Exit Select
                    Case Else
                        lMustRefresh = 0
                        loadCurrentURL()
                        Exit Select
                End Select
            Else
                lMustRefresh = 1 + refreshType
            End If
        Catch e As Exception
            Dim exception As Exception = e
            MsgBox("Fehler bei RefreshBrowser()" & vbCrLf & vbCrLf & exception.ToString())
        End Try

    End Sub

    ''' <summary>
    ''' An empty or about:blank address counts as the first load: the status page is shown and URL
    ''' is navigated. Otherwise the document the browser currently shows is reloaded, which may no
    ''' longer be URL if the user followed links.
    ''' </summary>
    Public Sub refreshCurrentPage()
        If webBrowser1.Url Is Nothing OrElse webBrowser1.Url.ToString() = String.Empty OrElse webBrowser1.Url.ToString().ToLower() = "about:blank" Then
            'first initialization of the page
            If Init("BrowserTab") Then
                AddParagraph("Seite wird geladen...")
                AddParagraph("Adresse: " & URL)
            End If

            Try
                webBrowser1.Navigate(URL)
            Catch e As Exception
                Dim exception As Exception = e
                MsgBox("Fehler bei webBrowser1.Navigate1" & vbCrLf & vbCrLf & exception.Message)
            End Try
        Else
            'only refresh, don't reinitialize the page
            'maybe that doesn't work (e.g. action in a form)
            Try
                webBrowser1.Refresh()
            Catch e As Exception
                Dim exception As Exception = e
                MsgBox("Fehler bei webBrowser1.Refresh()" & vbCrLf & vbCrLf & exception.Message)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Always navigates to the URL field, discarding wherever the user had browsed to, after
    ''' writing the status page when Init succeeds.
    ''' </summary>
    Public Sub loadCurrentURL()
        Dim sBrowserURL As [String] = Me.URL

        If Init("BrowserTab") Then
            AddParagraph("Seite wird geladen...")
            AddParagraph("Adresse: " & sBrowserURL)
        End If

        Try
            webBrowser1.Navigate(sBrowserURL)
        Catch e As Exception
            Dim exception As Exception = e
            MsgBox("Fehler bei webBrowser1.Navigate2" & vbCrLf & vbCrLf & exception.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The setter keeps Title and the visible tab text equal; Name keeps the value given at
    ''' construction.
    ''' </summary>
    Public Property TabText As String
        Get
            Return Text
        End Get
        Set(value As String)
            Title = value
            Text = Title
        End Set
    End Property

    ''' <summary>
    ''' Shows an error page titled sTitle. The sError line is skipped when it is Nothing or empty,
    ''' and each entry of sText becomes its own paragraph, so sText must not be Nothing.
    ''' </summary>
    Public Sub displayError(sTitle As String, sError As String, sText As String())
        If Init(sTitle) = False Then Exit Sub

        If sError IsNot Nothing Then
            If sError <> String.Empty Then AddParagraph(sError)
        End If

        For Each s As String In sText
            AddParagraph(s)
        Next s
    End Sub

    ''' <summary>
    ''' The document cached by Init; the paragraph and Clear methods do nothing until Init has set
    ''' it.
    ''' </summary>
    Private m_oDoc As HtmlDocument

    ''' <summary>
    ''' Prepares an empty styled page in the browser and returns True only when a document with a
    ''' body is available, so callers can skip writing paragraphs when it returns False.
    ''' </summary>
    Public Function Init(Title As String) As Boolean
        Try
            m_oDoc = webBrowser1.Document
        Catch ex As Exception
        End Try

        ' An existing document with a body is reused: its body is emptied, then the head, style
        ' and empty body markup are written with Document.Write.
        If m_oDoc IsNot Nothing AndAlso m_oDoc.Body IsNot Nothing Then
            m_oDoc.Body.InnerHtml = String.Empty
            m_oDoc.Write("<head><meta http-equiv=""content-type"" content=""text/html; charset=UTF-8"">")
            m_oDoc.Write("<title>" & Title & "</title>")
            m_oDoc.Write("<style><!--")
            m_oDoc.Write("body,td,a,p,.h{font-family: Arial, Helvetica, sans-serif; font-size: 12px;}")
            m_oDoc.Write(".h{font-size: 20px;}")
            m_oDoc.Write("q{color:#0000cc;}")
            m_oDoc.Write("//-->")
            m_oDoc.Write("</style>")
            m_oDoc.Write("<body>")
            m_oDoc.Write("</body>")
        Else
            ' Without a usable document, the browser is sent to about:blank and the message loop
            ' is pumped until IsBusy clears, so Document gets populated. DoEvents lets other UI
            ' events run during this wait.
            webBrowser1.Navigate("about:blank")
            While webBrowser1.IsBusy
                System.Windows.Forms.Application.DoEvents()
            End While

            Try
                m_oDoc = webBrowser1.Document
            Catch ex As Exception
            End Try

            If m_oDoc Is Nothing Then
                Return False
            Else
                ' A blank page that already has a body only needs clearing; without one, the
                ' skeleton markup is written to create it.
                If m_oDoc.Body IsNot Nothing Then
                    m_oDoc.Body.InnerHtml = String.Empty
                Else
                    m_oDoc.Write("<head><meta http-equiv=""content-type"" content=""text/html; charset=UTF-8"">")
                    m_oDoc.Write("<title>" & Title & "</title>")
                    m_oDoc.Write("<style><!--")
                    m_oDoc.Write("body,td,a,p,.h{font-family: Arial, Helvetica, sans-serif; font-size: 12px;}")
                    m_oDoc.Write(".h{font-size: 20px;}")
                    m_oDoc.Write("q{color:#0000cc;}")
                    m_oDoc.Write("//-->")
                    m_oDoc.Write("</style>")
                    m_oDoc.Write("<body>")
                    m_oDoc.Write("</body>")
                End If

                ' Writing may still leave no body, and AddParagraph dereferences Body, so Init
                ' reports failure here.
                If m_oDoc.Body Is Nothing Then
                    Return False
                End If
            End If
        End If

        Return True
    End Function
    ''' <summary>
    ''' Appends by reading the whole body HTML and assigning it back with one more paragraph. Only
    ''' CRLF pairs become line breaks: "A" &amp; vbCrLf &amp; "B" yields
    ''' "&lt;p&gt;A&lt;br&gt;B&lt;/p&gt;", while a lone LF is left as is.
    ''' </summary>
    Public Sub AddParagraph(Text As String)
        If m_oDoc Is Nothing Then
            Return
        End If

        m_oDoc.Body.InnerHtml = m_oDoc.Body.InnerHtml & "<p>" & Replace(Text, vbCrLf, "<br>", , , CompareMethod.Binary) & "</p>"
    End Sub

    ''' <summary>
    ''' Same as AddParagraph, but the new paragraph goes before the existing content, so the newest
    ''' text appears at the top.
    ''' </summary>
    Public Sub AddParagraph2(Text As String)
        If m_oDoc Is Nothing Then
            Return
        End If

        m_oDoc.Body.InnerHtml = "<p>" & Replace(Text, vbCrLf, "<br>", , , CompareMethod.Binary) & "</p>" & m_oDoc.Body.InnerHtml
    End Sub

    Public Sub Clear()
        If m_oDoc Is Nothing Then
            Return
        End If

        m_oDoc.Body.InnerHtml = String.Empty
    End Sub

    ''' <summary>
    ''' Reload is not done here; the owner handles ReloadClicked, which is raised with no event
    ''' args.
    ''' </summary>
    Private Sub buttonReload_Click(sender As Object, e As EventArgs) Handles buttonReload.Click
        RaiseEvent ReloadClicked(Me, Nothing)
    End Sub

    Private Sub buttonBack_Click(sender As Object, e As EventArgs) Handles buttonBack.Click
        webBrowser1.GoBack()
    End Sub

    Private Sub buttonForward_Click(sender As Object, e As EventArgs) Handles buttonForward.Click
        webBrowser1.GoForward()
    End Sub

    Private Sub buttonPrintPreview_Click(sender As Object, e As EventArgs) Handles buttonPrintPreview.Click
        webBrowser1.ShowPrintPreviewDialog()
    End Sub

    ''' <summary>
    ''' Stop disables itself; the Navigating handler enables it again when the next navigation
    ''' starts.
    ''' </summary>
    Private Sub buttonStop_Click(sender As Object, e As EventArgs) Handles buttonStop.Click
        webBrowser1.[Stop]()
        buttonStop.Enabled = False
    End Sub

    Private Sub buttonFullview_Click(sender As Object, e As EventArgs) Handles buttonFullview.Click
        toggleFullview(e)
    End Sub

    ''' <summary>
    ''' Double-clicking the toolbar does the same as the view button.
    ''' </summary>
    Private Sub toolStripMenu_DoubleClick(sender As Object, e As EventArgs) Handles toolStripMenu.DoubleClick
        toggleFullview(e)
    End Sub

    ''' <summary>
    ''' Walks up the parent chain from this tab. At each of four specific detail-view types, it
    ''' looks among that view's direct child controls for a splitter and calls a non-public toggle
    ''' method found by reflection. It stops after the first successful call. Any exception, and the
    ''' case where no matching parent or method is found, is silently ignored.
    ''' </summary>
    Private Sub toggleFullview(e As EventArgs)
        Try
            Dim parent As Control = Me
            While parent IsNot Nothing
                ' Parents are matched by full type name, so only these four view classes take
                ' part; any other ancestor is just skipped.
                If parent.GetType().FullName() = "Act.UI.ContactViews.ContactDetailView" OrElse parent.GetType().FullName() = "Act.UI.Groups.Views.GroupDetailView" OrElse parent.GetType().FullName() = "Act.UI.Companies.Views.CompanyDetailView" OrElse parent.GetType().FullName() = "Act.UI.Opportunities.Views.OpportunityDetailView" Then
                    For Each c As Control In parent.Controls
                        If TypeName(c) = "Splitter" Then
                            ' The binding flags cover static and instance members of any
                            ' visibility, so the view's own double-click handler is found even
                            ' though it is not public. It is invoked as if the splitter itself had
                            ' been double-clicked.
                            Dim method As System.Reflection.MethodInfo = parent.[GetType]().GetMethod("split_DoubleClick", System.Reflection.BindingFlags.[Static] Or System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Instance)
                            If method IsNot Nothing Then
                                method.Invoke(parent, New Object() {c, e})
                                Return
                            End If
                        End If

                        ' For this splitter type, the toggle method lives on the splitter itself
                        ' and takes no arguments.
                        If TypeName(c) = "ThemedSplitter" Then
                            Dim method As System.Reflection.MethodInfo = c.[GetType]().GetMethod("ToggleMinMaxPosition", System.Reflection.BindingFlags.[Static] Or System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Instance)
                            If method IsNot Nothing Then
                                method.Invoke(c, Nothing)
                                Return
                            End If
                        End If
                        ' Covers controls derived from Splitter whose type name differs. The
                        ' view's handler is tried first, then the splitter's own toggle method.
                        Dim oSplitter As Splitter = TryCast(c, Splitter)

                        If Not oSplitter Is Nothing Then
                            Dim method As System.Reflection.MethodInfo = parent.[GetType]().GetMethod("split_DoubleClick", System.Reflection.BindingFlags.[Static] Or System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Instance)

                            If method IsNot Nothing Then
                                method.Invoke(parent, New Object() {oSplitter, e})
                                Return
                            End If

                            method = c.[GetType]().GetMethod("ToggleMinMaxPosition", System.Reflection.BindingFlags.[Static] Or System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Instance)
                            If method IsNot Nothing Then
                                method.Invoke(c, Nothing)
                                Return
                            End If
                        End If
                    Next
                End If

                ' Moves on to the next ancestor; the loop ends when the top of the control tree is
                ' reached.
                parent = parent.Parent
            End While
        Catch ex As Exception
        End Try
    End Sub

    Private Sub webBrowser1_CanGoBackChanged(sender As Object, e As EventArgs) Handles webBrowser1.CanGoBackChanged
        refreshButtonBack()
    End Sub

    Private Sub webBrowser1_CanGoForwardChanged(sender As Object, e As EventArgs) Handles webBrowser1.CanGoForwardChanged
        refreshButtonForward()
    End Sub

    ''' <summary>
    ''' Back is enabled exactly when the browser has history to go back to.
    ''' </summary>
    Private Sub refreshButtonBack()
        If webBrowser1.CanGoBack Then
            buttonBack.Enabled = True
        Else
            buttonBack.Enabled = False
        End If
    End Sub

    Private Sub refreshButtonForward()
        If webBrowser1.CanGoForward Then
            buttonForward.Enabled = True
        Else
            buttonForward.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Stop is enabled only between the start and end of a navigation.
    ''' </summary>
    Private Sub webBrowser1_Navigating(sender As Object, e As WebBrowserNavigatingEventArgs) Handles webBrowser1.Navigating
        buttonStop.Enabled = True
    End Sub

    Private Sub webBrowser1_Navigated(sender As Object, e As WebBrowserNavigatedEventArgs) Handles webBrowser1.Navigated
        buttonStop.Enabled = False
    End Sub

    ''' <summary>
    ''' Runs a refresh that RefreshBrowser stored while the tab was hidden, clearing lMustRefresh
    ''' first so the refresh runs only once.
    ''' </summary>
    Private Sub webBrowser1_VisibleChanged(sender As Object, e As EventArgs) Handles webBrowser1.VisibleChanged
        If bVisibleEventEnabled AndAlso webBrowser1.Visible AndAlso lMustRefresh <> 0 Then
            Select Case lMustRefresh
                Case 1
                    lMustRefresh = 0
                    loadCurrentURL()
                    Exit Select
                Case 2
                    lMustRefresh = 0
                    refreshCurrentPage()
                    Exit Select
                Case Else
                    lMustRefresh = 0
                    loadCurrentURL()
                    Exit Select
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Navigation flags for the underlying browser control. Each value is a single bit, so flags
    ''' combine with Or.
    ''' </summary>
    Private Enum BrowserNavConstants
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
        navOpenBackgroundTab = &H1000
        navKeepWordWheelText = &H2000
    End Enum

End Class

''' <summary>
''' Item for list controls: Text is what is shown, and Value holds the data tied to it.
''' </summary>
Public Class ComboItem
    Public Text As String
    Public Value As String
    Public Sub New(sText As String, sValue As String)
        Text = sText
        Value = sValue
    End Sub

    ''' <summary>
    ''' List controls such as ComboBox display an item's ToString, so returning Text makes the item
    ''' show its text rather than its type name.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Text
    End Function
End Class
