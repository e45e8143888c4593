Imports System.Text
Imports System.Net
Imports System.IO
Imports System.Text.RegularExpressions


Public Class HTTPBrowser
Inherits BaseErrorMessage

    Private m_sURL As String
    ''' <summary>
    ''' Values placed into the {0}, {1}... placeholders of m_sURL when Browse builds the request
    ''' address; Nothing means the URL is used as written.
    ''' </summary>
    Private m_aURLArgs() As String
    Private m_sRegExp As String
    Private m_sHTMLCode As String
    ''' <summary>
    ''' Compiled from m_sRegExp by Search and kept between calls, so a later Search with an empty
    ''' pattern reuses it.
    ''' </summary>
    Private m_oRegExp As System.Text.RegularExpressions.Regex
    ''' <summary>
    ''' Result of the last Search; Nothing when there was no HTML or matching failed, which
    ''' MatchCount reports as zero.
    ''' </summary>
    Private m_oMatches As System.Text.RegularExpressions.MatchCollection
    Private m_lRegOptions As System.Text.RegularExpressions.RegexOptions
    ''' <summary>
    ''' Host of the last URL Browse requested, set before the request is sent.
    ''' </summary>
    Private m_sHost As String

    ''' <summary>
    ''' Matches a single opening or closing tag with optional attributes whose values are
    ''' double-quoted, single-quoted or bare, plus an optional " /", such as &lt;a href="x"&gt; or
    ''' &lt;/b&gt;.
    ''' </summary>
    Private m_sRegExpTag As String = "</*[a-zA-z][a-zA-z0-9]*\s*([a-zA-Z][a-zA-Z\-]*=(([""][^""]*[""])|(['][^']*['])|([^"" '>]+))\s*)*( /)*>"
    ''' <summary>
    ''' One match at position 0 repeats the group, so the named Text group collects each run of text
    ''' before a tag or the end; for "Hello &lt;b&gt;World&lt;/b&gt;" the captures include "Hello"
    ''' and "World".
    ''' </summary>
    Private m_sRegExpTagTextMatches As String = "([\s\n]*(?<Text>[^<]*?)[\s\n]*((?<Tag><.*?>)|$))*"
    Private m_sRegExpReplaceAllWhiteSpaceAndEnter As String = "[\s\n]"
    Private m_sRegExpReplaceAllMultiSpace As String = "[ ][ ]+"
    ''' <summary>
    ''' Removes a span with class hide up to the first following &lt;/span&gt;; Singleline lets the
    ''' content span lines.
    ''' </summary>
    Private m_sRegExpReplaceAllSpanTagsWithClassHide As String = "<\s*span\s+class\s*=\s*['""]hide[""']\s*>.+?</span>"

    Private m_oRegExpTag As System.Text.RegularExpressions.Regex
    Private m_oRegExpTextOnly As System.Text.RegularExpressions.Regex

    Private m_oRegExpReplaceAllWhiteSpaceAndEnter As System.Text.RegularExpressions.Regex
    Private m_oRegExpReplaceAllMultiSpace As System.Text.RegularExpressions.Regex
    Private m_oRegExpReplaceAllSpanTagsWithClassHide As System.Text.RegularExpressions.Regex

    Public Sub New()
        MyBase.New()
        ' Sets a default match timeout for the whole application domain, so regular expressions
        ' created afterwards without their own timeout, including those built below and in Search,
        ' stop with a timeout exception after two seconds.
        AppDomain.CurrentDomain.SetData("REGEX_DEFAULT_MATCH_TIMEOUT", TimeSpan.FromSeconds(2))
        m_sURL = String.Empty
        m_aURLArgs = Nothing
        m_sRegExp = String.Empty
        m_sHTMLCode = String.Empty
        m_sHost = String.Empty
        m_oRegExpTag = New System.Text.RegularExpressions.Regex(m_sRegExpTag, System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.ExplicitCapture Or System.Text.RegularExpressions.RegexOptions.Singleline)
        m_oRegExpTextOnly = New System.Text.RegularExpressions.Regex(m_sRegExpTagTextMatches, System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.ExplicitCapture Or System.Text.RegularExpressions.RegexOptions.Compiled Or System.Text.RegularExpressions.RegexOptions.Singleline)
        m_oRegExpReplaceAllMultiSpace = New System.Text.RegularExpressions.Regex(m_sRegExpReplaceAllMultiSpace, System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.ExplicitCapture Or System.Text.RegularExpressions.RegexOptions.Compiled Or System.Text.RegularExpressions.RegexOptions.Singleline)
        m_oRegExpReplaceAllWhiteSpaceAndEnter = New System.Text.RegularExpressions.Regex(m_sRegExpReplaceAllWhiteSpaceAndEnter, System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.ExplicitCapture Or System.Text.RegularExpressions.RegexOptions.Compiled Or System.Text.RegularExpressions.RegexOptions.Singleline)
        m_oRegExpReplaceAllSpanTagsWithClassHide = New System.Text.RegularExpressions.Regex(m_sRegExpReplaceAllSpanTagsWithClassHide, System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.ExplicitCapture Or System.Text.RegularExpressions.RegexOptions.Compiled Or System.Text.RegularExpressions.RegexOptions.Singleline)
    End Sub

    Public Property HTMLCode() As String
        Get
            Return m_sHTMLCode
        End Get
        Set(ByVal Value As String)
            m_sHTMLCode = Value
        End Set
    End Property

    Public Property RegExp() As String
        Get
            Return m_sRegExp
        End Get
        Set(ByVal Value As String)
            m_sRegExp = Value
        End Set
    End Property

    Public Property RegOptions() As RegexOptions
        Get
            Return m_lRegOptions
        End Get
        Set(ByVal Value As RegexOptions)
            m_lRegOptions = Value
        End Set
    End Property

    Public Property UrlArgs() As String()
        Get
            Return Me.m_aURLArgs
        End Get
        Set(ByVal Value As String())
            Me.m_aURLArgs = Value
        End Set
    End Property

    Public ReadOnly Property BrowsedHost() As String
        Get
            Return m_sHost
        End Get
    End Property

    ''' <summary>
    ''' URL may hold String.Format placeholders that Browse fills from Args, for example "?q={0}"
    ''' with Args {"abc"} gives "?q=abc".
    ''' </summary>
    Public Sub New(ByVal URL As String, ByVal Args As String(), ByVal RegExp As String, ByVal RegOption As RegexOptions)
        MyClass.New()
        m_sURL = URL
        m_aURLArgs = Args
        m_sRegExp = RegExp
        m_lRegOptions = RegOption
    End Sub

    Public Sub Browse()
        Dim lBytesRead As Int32
        Dim lLoop As Int32
        Dim aBuffer(8191) As Byte
        Dim oEncode As System.Text.Encoding
        Dim oResponseStream As IO.Stream
        Dim oRequest As HttpWebRequest
        Dim oResponse As HttpWebResponse
        Dim oResultHTML As StringBuilder
        Dim oWebEx As WebException
        Dim oEx As Exception
        Dim sURL As String
        ' Clearing first means a stale error from an earlier call is not mistaken for a failure of
        ' this one.
        Me.ClearError()
        m_sHTMLCode = String.Empty
        If (m_aURLArgs Is Nothing) Then
            sURL = m_sURL
        Else
            ' String.Format and WebRequest.Create run outside any Try, so a malformed placeholder
            ' or address raises out of Browse instead of going through SetError.
            sURL = String.Format(m_sURL, m_aURLArgs)
        End If
        ' Limit to Tls 1.2
        System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
        oRequest = CType(WebRequest.Create(sURL), HttpWebRequest)
        oRequest.UserAgent = "Mozilla/5.0 (compatible; MSIE 9.0; Windows NT 6.1; Trident/5.0)"
        ' Timeout limits the wait for GetResponse to 5 s, ReadWriteTimeout limits each stream read
        ' to 10 s.
        oRequest.Timeout = 5000
        oRequest.ReadWriteTimeout = 10000
        ' RequestUri is the address as requested, so BrowsedHost is set even when the request then
        ' fails.
        m_sHost = oRequest.RequestUri.Host
        Try
            oResponse = CType(oRequest.GetResponse(), HttpWebResponse)
        Catch oWebEx
            Select Case oWebEx.Status
                Case WebExceptionStatus.ProtocolError
                    If Not oWebEx.Response Is Nothing Then
                        Select Case CType(oWebEx.Response, System.Net.HttpWebResponse).StatusCode
                            ' A 410 response and, below, a closed connection end with empty HTML
                            ' and no error recorded, so callers see an empty page rather than a
                            ' failure.
                            Case HttpStatusCode.Gone
                                m_sHTMLCode = String.Empty
                                Exit Sub
                            Case Else
                                ' Every other HTTP error status is recorded together with the URL
                                ' and status code.
                                Me.SetError(oWebEx, "Error occurred while HttpWebRequest '{0}'. Webex.response.SatusCode is {1}", sURL, CType(oWebEx.Response, System.Net.HttpWebResponse).StatusCode)
                                m_sHTMLCode = String.Empty
                                Exit Sub
                        End Select 'Select Case CType(oWebEx.Response, System.Net.HttpWebResponse).StatusCode
                    Else 'If Not oWebEx.Response Is Nothing
                        Me.SetError(oWebEx, "Error occurred while HttpWebRequest '{0}'. Webex.response is nothing.", sURL)
                        m_sHTMLCode = String.Empty
                        Exit Sub
                    End If
                Case WebExceptionStatus.ConnectionClosed
                    m_sHTMLCode = String.Empty
                    Exit Sub
                Case Else
                    Me.SetError(oWebEx, "Error occurred while HttpWebRequest '{0}'. Webex.Status is {1}.", sURL, oWebEx.Status)
                    m_sHTMLCode = String.Empty
                    Exit Sub
            End Select 'Select Case oWebEx.Status
        Catch oEx
            Me.SetError(oEx, "Error occurred while HttpWebRequest '{0}'.", sURL)
            m_sHTMLCode = String.Empty
            Exit Sub
        End Try
        oResponseStream = oResponse.GetResponseStream()
        lLoop = 0
        ' Only a content type containing "utf-8" after its first character selects UTF-8. Anything
        ' else is decoded as Latin-1.
        If oResponse.ContentType.ToLower.IndexOf("utf-8") > 0 Then
            oEncode = System.Text.Encoding.UTF8
        Else
            oEncode = System.Text.Encoding.GetEncoding("iso-8859-1")
        End If
        oResultHTML = New StringBuilder
        ' A Decoder keeps partial byte sequences between calls, so a UTF-8 character split across
        ' two 8192-byte reads still decodes correctly.
        Dim oDecoder As System.Text.Decoder = oEncode.GetDecoder()
        ' Sized for the largest number of characters one full buffer can decode to.
        Dim aChars(oEncode.GetMaxCharCount(aBuffer.Length)) As Char
        Try
            Do
                ' Read returns 0 only at the end of the stream; read errors or timeouts here are
                ' not caught and leave Browse after the Finally closes the response.
                lBytesRead = oResponseStream.Read(aBuffer, 0, aBuffer.Length)
                If lBytesRead > 0 Then
                    oResultHTML.Append(aChars, 0, oDecoder.GetChars(aBuffer, 0, lBytesRead, aChars, 0))
                    ' Lets Windows Forms process pending events between chunks while the download
                    ' runs.
                    System.Windows.Forms.Application.DoEvents()
                End If
                lLoop = lLoop + 1
            Loop While Not lBytesRead = 0
        Finally
            ' Closing the response hands its connection back: a provider takes only two at a time.
            oResponse.Close()
        End Try
        m_sHTMLCode = oResultHTML.ToString
        ' Whitespace is collapsed before entities are decoded, so runs of &nbsp; stay as several
        ' spaces. Hidden spans are removed last and therefore see the decoded text.
        m_sHTMLCode = RemoveWhiteSpaces(m_sHTMLCode)
        m_sHTMLCode = ReplaceSpecialChars(m_sHTMLCode)
        m_sHTMLCode = RemoveSpanTagsWhithClassHide(m_sHTMLCode)
    End Sub

    ''' <summary>
    ''' Deletes every tag matched by the tag pattern and keeps the text between, so
    ''' "&lt;b&gt;Hi&lt;/b&gt;" becomes "Hi".
    ''' </summary>
    Public Function RemoveTags(ByVal sText As String) As String
        RemoveTags = m_oRegExpTag.Replace(sText, String.Empty)
    End Function

    ''' <summary>
    ''' Returns an empty string for Nothing or all-blank input and the input unchanged when no text
    ''' captures are found; otherwise joins the non-blank text pieces with single spaces.
    ''' </summary>
    Public Function GetTextOnly(ByVal sValue As String) As String
        Dim lIndex As Integer
        Dim oMatches As System.Text.RegularExpressions.MatchCollection

        If sValue Is Nothing Then Return String.Empty

        ' Der Wert enthält nur Leerzeichen
        If sValue.Trim.Length = 0 Then Return String.Empty

        oMatches = m_oRegExpTextOnly.Matches(sValue)
        If oMatches Is Nothing OrElse oMatches.Count = 0 Then Return sValue
        If oMatches(0).Groups("Text").Captures.Count = 0 Then Return sValue

        Dim oText As System.Text.StringBuilder = New System.Text.StringBuilder
        For lIndex = 0 To oMatches(0).Groups("Text").Captures.Count - 1
            If oMatches(0).Groups("Text").Captures(lIndex).ToString.Trim.Length > 0 Then
                ' Adds a separator only once text is present, so the result has no leading space.
                If oText.ToString.Length > 0 Then oText.Append(" ")
                oText.Append(oMatches(0).Groups("Text").Captures(lIndex).Value)
            End If
        Next lIndex
        Return oText.ToString
    End Function

    ''' <summary>
    ''' Collapses each run of whitespace other than CR and LF into one space; line breaks are kept
    ''' and end the run, so "a \t\r\n  b" becomes "a \r\n b".
    ''' </summary>
    Private Function RemoveWhiteSpaces(ByVal sText As String) As String
        Dim lLoop As Int32
        Dim oChar As Char
        Dim oResultText As StringBuilder
        Dim lFound As Boolean
        oResultText = New StringBuilder
        lFound = False
        For lLoop = 0 To sText.Length - 1
            oChar = sText(lLoop)
            If Char.IsWhiteSpace(oChar) And Not oChar = vbCr And Not oChar = vbLf Then
                If Not lFound Then
                    lFound = True
                    oResultText.Append(" ")
                End If
            Else 'If Char.IsWhiteSpace(oChar)
                lFound = False
                oResultText.Append(oChar)
            End If 'If Char.IsWhiteSpace(oChar)
        Next lLoop
        RemoveWhiteSpaces = oResultText.ToString
    End Function

    ''' <summary>
    ''' Only runs of two or more plain spaces are shortened; tabs and line breaks stay.
    ''' </summary>
    Public Function RemoveMultiSpaces(ByVal sValue As String) As String
        Return m_oRegExpReplaceAllMultiSpace.Replace(sValue, " ")
    End Function

    ''' <summary>
    ''' Each whitespace character, CR and LF included, becomes one space, so "\r\n" turns into two
    ''' spaces; RemoveMultiSpaces can collapse them afterwards.
    ''' </summary>
    Public Function RemoveWhiteSpaceAndEnter(ByVal sValue As String) As String
        Return m_oRegExpReplaceAllWhiteSpaceAndEnter.Replace(sValue, " ")
    End Function

    Public Function RemoveSpanTagsWhithClassHide(ByVal sValue As String) As String
        Return m_oRegExpReplaceAllSpanTagsWithClassHide.Replace(sValue, String.Empty)
    End Function

    ''' <summary>
    ''' Decodes only the sixteen named entities listed, by case-sensitive text replacement, so
    ''' numeric entities and entities written in other casing remain; then turns backslash-U escapes
    ''' into characters.
    ''' </summary>
    Private Function ReplaceSpecialChars(ByVal sText As String) As String
        Dim lLoop As Int32
        Dim aReplace() As String
        Dim aBy() As String
        Dim sUnicode As String
        Dim oUnicode As System.Text.RegularExpressions.Regex
        Dim oText As StringBuilder
        oText = New StringBuilder(sText)
        aReplace = New String(15) {}
        aReplace(0) = "&nbsp;"
        aReplace(1) = "&amp;"
        aReplace(2) = "&quot;"
        aReplace(3) = "&lt;"
        aReplace(4) = "&gt;"
        aReplace(5) = "&reg;"
        aReplace(6) = "&copy;"
        aReplace(7) = "&bull;"
        aReplace(8) = "&trade;"
        aReplace(9) = "&auml;"
        aReplace(10) = "&Auml;"
        aReplace(11) = "&uuml;"
        aReplace(12) = "&Uuml;"
        aReplace(13) = "&ouml;"
        aReplace(14) = "&Ouml;"
        aReplace(15) = "&szlig;"
        ' The entity names move to aBy and aReplace is reused for the replacement texts, so both
        ' arrays pair up by index.
        aBy = aReplace
        aReplace = New String(15) {}
        aReplace(0) = " "
        aReplace(1) = "&"
        aReplace(2) = Chr(34)
        aReplace(3) = "<"
        aReplace(4) = ">"
        aReplace(5) = "®"
        aReplace(6) = "©"
        aReplace(7) = ChrW(&H2022)
        ' The trademark entity becomes the two letters TM rather than a symbol.
        aReplace(8) = "TM"
        aReplace(9) = "ä"
        aReplace(10) = "Ä"
        aReplace(11) = "ü"
        aReplace(12) = "Ü"
        aReplace(13) = "ö"
        aReplace(14) = "Ö"
        aReplace(15) = "ß"
        ' Replacement runs in table order, except that &amp; is decoded last, so
        ' "&amp;lt;" ends up as "&lt;".
        For lLoop = 0 To aBy.Length - 1
            If lLoop <> 1 Then oText.Replace(aBy(lLoop), aReplace(lLoop))
        Next lLoop
        oText.Replace(aBy(1), aReplace(1))
        sUnicode = "\\[Uu]\+*([0-9A-Fa-f]{4})"
        oUnicode = New System.Text.RegularExpressions.Regex(sUnicode)
        ReplaceSpecialChars = oUnicode.Replace( _
            oText.ToString, _
            AddressOf ReplaceUnicode)
    End Function

    ''' <summary>
    ''' Group 1 is always four hex digits, so the value fits UInt16 (at most FFFF); "00e4" gives
    ''' 228, which ChrW turns into "ä".
    ''' </summary>
    Private Function ReplaceUnicode(ByVal m As Match) As String
        Dim c As UInt16
        c = Convert.ToUInt16(m.Groups(1).Value, 16)
        ReplaceUnicode = ChrW(c).ToString
    End Function

    ''' <summary>
    ''' Clears any error left by Browse, so that error must be read before searching; a pattern that
    ''' fails to compile is recorded and the Regex from an earlier Search stays in use.
    ''' </summary>
    Public Sub Search()
        Me.ClearError()
        If m_sRegExp.Length > 0 Then
            Try
                m_oRegExp = New Regex(m_sRegExp, m_lRegOptions)
            Catch oEx As Exception
                SetError(oEx.Message)
            End Try
        End If
        If m_sHTMLCode.Length = 0 Then
            m_oMatches = Nothing
        Else 'If m_sHTMLCode.Length = 0 Then
            Try
                ' MatchCollection is evaluated lazily, so Count is read here to run the whole
                ' match inside this Try.
                m_oMatches = m_oRegExp.Matches(m_sHTMLCode)
                ' Any failure while matching, a regex timeout included, lands in the Catch and
                ' leaves no matches.
                Dim lCount As Int32 = m_oMatches.Count
            Catch oEx As Exception
                SetError(oEx.Message)
                m_oMatches = Nothing
            End Try
        End If
    End Sub

    Public ReadOnly Property MatchCount() As Int32
        Get
            If m_oMatches Is Nothing Then
                Return 0
            Else
                Return m_oMatches.Count
            End If
        End Get
    End Property

    ''' <summary>
    ''' Default indexer giving the number of captures of group 1 in the given match; an index
    ''' outside the matches returns 0, and a Search that produced matches must have run, since the
    ''' collection is read without a Nothing check.
    ''' </summary>
    Default Public ReadOnly Property CaptureCount(ByVal MatchIndex As Int32) As Int32
        Get
            If (MatchIndex >= 0) And (MatchIndex < m_oMatches.Count) Then
                If (m_oMatches(MatchIndex).Groups.Count > 0) Then
                    Return m_oMatches(MatchIndex).Groups(1).Captures.Count
                End If
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns the trimmed value of one capture of a named group, or an empty string for a match
    ''' index out of range; an unknown group name or capture number raises inside the Try and is
    ''' recorded as an error.
    ''' </summary>
    Public ReadOnly Property Match(ByVal lIndex As Int32, ByVal GroupName As String, ByVal CaptureNr As Integer) As String
        Get
            If lIndex < 0 Or lIndex > MatchCount - 1 Then Return String.Empty
            Try
                Return m_oMatches(lIndex).Groups(GroupName).Captures(CaptureNr).Value.ToString.Trim
            Catch oEx As Exception
                SetError(oEx.Message)
                Return String.Empty
            End Try
        End Get
    End Property

End Class 'Public Class HTTPBrowser
