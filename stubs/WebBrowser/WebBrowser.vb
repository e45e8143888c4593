' Stand-in for the browser renderer (System.Windows.Forms.WebBrowser with its HtmlDocument): Mono has
' no browser engine (its WebBrowser needs a library this machine lacks and never stops being busy).
' This control fetches and renders nothing: it records the addresses it is told to show (with the
' back/forward history), reports each navigation as done at once (Navigating, Navigated,
' DocumentCompleted; IsBusy stays False), shows the address and the text written into its document,
' and keeps ObjectForScripting for the page's script (window.external). Linked as source where the
' files use WebBrowser, so these types are preferred over System.Windows.Forms'.
Namespace Global.System.Windows.Forms

    Public Class WebBrowser
        Inherits Control

        Private ReadOnly m_History As New Global.System.Collections.Generic.List(Of Uri)
        Private m_Index As Integer = -1
        Private m_Document As HtmlDocument

        Public Event Navigating As WebBrowserNavigatingEventHandler
        Public Event Navigated As WebBrowserNavigatedEventHandler
        Public Event DocumentCompleted As WebBrowserDocumentCompletedEventHandler
        Public Event CanGoBackChanged As EventHandler
        Public Event CanGoForwardChanged As EventHandler

        ''' <summary>Every address navigated to, in order (what the renderer was told to show).</summary>
        Public ReadOnly Navigations As New Global.System.Collections.Generic.List(Of String)
        ''' <summary>How often Stop and Refresh were called.</summary>
        Public StopCount, RefreshCount As Integer

        Public Property ScriptErrorsSuppressed As Boolean
        Public Property ObjectForScripting As Object

        Public Sub New()
            BackColor = Drawing.Color.White
            SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer, True)
        End Sub

        Public Property Url As Uri
            Get
                If m_Index < 0 Then Return Nothing
                Return m_History(m_Index)
            End Get
            Set(ByVal value As Uri)
                Navigate(If(value Is Nothing, "about:blank", value.ToString()))
            End Set
        End Property

        Public ReadOnly Property Document As HtmlDocument
            Get
                Return m_Document
            End Get
        End Property

        ''' <summary>Nothing is fetched, so a navigation is done as soon as it is reported.</summary>
        Public ReadOnly Property IsBusy As Boolean
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property CanGoBack As Boolean
            Get
                Return m_Index > 0
            End Get
        End Property

        Public ReadOnly Property CanGoForward As Boolean
            Get
                Return m_Index < m_History.Count - 1
            End Get
        End Property

        ''' <summary>The renderer's COM object: there is none.</summary>
        Public ReadOnly Property ActiveXInstance As Object
            Get
                Return Nothing
            End Get
        End Property

        Public Sub Navigate(ByVal urlString As String)
            Dim oUri As Uri = Nothing
            If Not Uri.TryCreate(urlString, UriKind.Absolute, oUri) Then
                ' The address as a user would type it: a host name without a scheme.
                oUri = New Uri("http://" & urlString)
            End If
            Dim e As New WebBrowserNavigatingEventArgs(oUri, String.Empty)
            RaiseEvent Navigating(Me, e)
            If e.Cancel Then Return
            Dim bBack As Boolean = CanGoBack, bForward As Boolean = CanGoForward
            m_History.RemoveRange(m_Index + 1, m_History.Count - m_Index - 1)
            m_History.Add(oUri)
            m_Index = m_History.Count - 1
            Navigations.Add(oUri.ToString())
            Shown(bBack, bForward)
        End Sub

        Public Function GoBack() As Boolean
            If Not CanGoBack Then Return False
            Dim bBack As Boolean = CanGoBack, bForward As Boolean = CanGoForward
            m_Index -= 1
            Shown(bBack, bForward)
            Return True
        End Function

        Public Function GoForward() As Boolean
            If Not CanGoForward Then Return False
            Dim bBack As Boolean = CanGoBack, bForward As Boolean = CanGoForward
            m_Index += 1
            Shown(bBack, bForward)
            Return True
        End Function

        Public Sub [Stop]()
            StopCount += 1
        End Sub

        ''' <summary>Shows the current address again (a new, empty document).</summary>
        Public Overrides Sub Refresh()
            RefreshCount += 1
            If m_Index >= 0 Then Shown(CanGoBack, CanGoForward)
            MyBase.Refresh()
        End Sub

        Private Sub Shown(ByVal bBackBefore As Boolean, ByVal bForwardBefore As Boolean)
            m_Document = New HtmlDocument(Me, Url)
            If bBackBefore <> CanGoBack Then RaiseEvent CanGoBackChanged(Me, EventArgs.Empty)
            If bForwardBefore <> CanGoForward Then RaiseEvent CanGoForwardChanged(Me, EventArgs.Empty)
            RaiseEvent Navigated(Me, New WebBrowserNavigatedEventArgs(Url))
            RaiseEvent DocumentCompleted(Me, New WebBrowserDocumentCompletedEventArgs(Url))
            Invalidate()
        End Sub

        ''' <summary>The address and the document's text, as lines.</summary>
        Public ReadOnly Property DisplayText As String
            Get
                Dim s As String = If(m_Document Is Nothing, String.Empty, m_Document.Text)
                Return If(Url Is Nothing, String.Empty, Url.ToString()) & vbLf & s
            End Get
        End Property

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            If Url Is Nothing Then Return
            Using oBold As New Drawing.Font(Font, Drawing.FontStyle.Bold)
                e.Graphics.DrawString(Url.ToString(), oBold, Drawing.Brushes.Black, New Drawing.RectangleF(8, 8, Math.Max(1, Width - 16), 40))
            End Using
            If m_Document IsNot Nothing Then
                e.Graphics.DrawString(m_Document.Text, Font, Drawing.Brushes.Black, New Drawing.RectangleF(8, 52, Math.Max(1, Width - 16), Math.Max(1, Height - 60)))
            End If
        End Sub

        ''' <summary>The print preview: a window with what is shown (address and text); no printer is needed.</summary>
        Public Sub ShowPrintPreviewDialog()
            Using oPreview As New Form With {.Text = "Print preview", .ClientSize = New Drawing.Size(600, 400), .ShowInTaskbar = False}
                oPreview.Controls.Add(New TextBox With {.Multiline = True, .ReadOnly = True, .Dock = DockStyle.Fill, .Text = DisplayText.Replace(vbLf, vbCrLf)})
                oPreview.ShowDialog(FindForm())
            End Using
        End Sub

        Friend Sub DocumentChanged()
            Invalidate()
        End Sub
    End Class

    ''' <summary>The document of the stand-in renderer: the HTML written into it, with its body.</summary>
    Public Class HtmlDocument
        Private ReadOnly m_Browser As WebBrowser
        Private ReadOnly m_Url As Uri
        Private ReadOnly m_Html As New Global.System.Text.StringBuilder

        Friend Sub New(ByVal browser As WebBrowser, ByVal url As Uri)
            m_Browser = browser
            m_Url = url
        End Sub

        Public ReadOnly Property Url As Uri
            Get
                Return m_Url
            End Get
        End Property

        Public ReadOnly Property Window As HtmlWindow
            Get
                Return New HtmlWindow(m_Browser)
            End Get
        End Property

        ''' <summary>document.open: the document is emptied and written anew.</summary>
        Public Function OpenNew(ByVal replaceInHistory As Boolean) As HtmlDocument
            m_Html.Clear()
            m_Browser.DocumentChanged()
            Return Me
        End Function

        Public Sub Write(ByVal text As String)
            m_Html.Append(text)
            m_Browser.DocumentChanged()
        End Sub

        Public ReadOnly Property Html As String
            Get
                Return m_Html.ToString()
            End Get
        End Property

        ''' <summary>The body element; Nothing until a body was written.</summary>
        Public ReadOnly Property Body As HtmlElement
            Get
                If Html.IndexOf("<body>", StringComparison.OrdinalIgnoreCase) < 0 Then Return Nothing
                Return New HtmlElement(Me)
            End Get
        End Property

        ''' <summary>The text of the body: tags dropped, a paragraph or line break per line.</summary>
        Public ReadOnly Property Text As String
            Get
                Dim s As String = If(Body Is Nothing, String.Empty, Body.InnerHtml)
                s = Global.System.Text.RegularExpressions.Regex.Replace(s, "<(/p|br\s*/?)>", vbLf, Global.System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                s = Global.System.Text.RegularExpressions.Regex.Replace(s, "<[^>]*>", String.Empty)
                Return Global.System.Net.WebUtility.HtmlDecode(s)
            End Get
        End Property

        Friend Property BodyHtml As String
            Get
                Dim s As String = Html
                Dim iStart As Integer = s.IndexOf("<body>", StringComparison.OrdinalIgnoreCase) + "<body>".Length
                Dim iEnd As Integer = s.IndexOf("</body>", iStart, StringComparison.OrdinalIgnoreCase)
                If iEnd < 0 Then iEnd = s.Length
                Return s.Substring(iStart, iEnd - iStart)
            End Get
            Set(ByVal value As String)
                Dim s As String = Html
                Dim iStart As Integer = s.IndexOf("<body>", StringComparison.OrdinalIgnoreCase) + "<body>".Length
                Dim iEnd As Integer = s.IndexOf("</body>", iStart, StringComparison.OrdinalIgnoreCase)
                If iEnd < 0 Then iEnd = s.Length
                m_Html.Remove(iStart, iEnd - iStart).Insert(iStart, value)
                m_Browser.DocumentChanged()
            End Set
        End Property
    End Class

    Public Class HtmlElement
        Private ReadOnly m_Document As HtmlDocument
        Friend Sub New(ByVal document As HtmlDocument)
            m_Document = document
        End Sub
        Public Property InnerHtml As String
            Get
                Return m_Document.BodyHtml
            End Get
            Set(ByVal value As String)
                m_Document.BodyHtml = value
            End Set
        End Property
    End Class

    ''' <summary>The page's window: External is the browser's ObjectForScripting (window.external).</summary>
    Public Class HtmlWindow
        Private ReadOnly m_Browser As WebBrowser
        Friend Sub New(ByVal browser As WebBrowser)
            m_Browser = browser
        End Sub
        Public ReadOnly Property External As Object
            Get
                Return m_Browser.ObjectForScripting
            End Get
        End Property
    End Class
End Namespace
