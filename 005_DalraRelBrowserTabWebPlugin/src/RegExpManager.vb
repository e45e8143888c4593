' Wraps a .NET Regex built from a stored pattern and options, and keeps the text and
' MatchCollection of the last TrySearch, TryReplace or TryInject call. Those three clear the
' matches, rebuild the Regex on every call and then match, while RemoveMatches, RemoveGroup,
' MatchCount, CaptureCount and Match read the stored state afterwards. TryReplace and TryInject
' rely on a named group "Link" in the pattern. Empty input and patterns that fail to build are
' reported as False or an empty string rather than as exceptions.
Imports System.Text.RegularExpressions
Imports System.Text

Public Class RegExpManager
    Private m_sRegExp As String = String.Empty
    Private m_sText As String = String.Empty
    Private m_oRegExp As Regex
    Private m_oMatches As MatchCollection
    ''' <summary>
    ''' ExplicitCapture makes only named groups capture, which the "Link" lookups and the group-1
    ''' count depend on; Singleline lets "." cross line breaks. The two-argument constructor
    ''' replaces this whole set.
    ''' </summary>
    Private m_lRegOptions As RegexOptions = RegexOptions.IgnoreCase Or RegexOptions.ExplicitCapture Or RegexOptions.Compiled _
                            Or RegexOptions.Singleline

    Public Sub New()
    End Sub

    Public Sub New(ByVal RegExp As String, ByVal RegOption As RegexOptions)
        Me.New()

        m_sRegExp = RegExp
        m_lRegOptions = RegOption
    End Sub

    Public Property RegExp As String
        Get
            Return m_sRegExp
        End Get
        Set(value As String)
            m_sRegExp = value
        End Set
    End Property

    Public Property RegOptions As RegexOptions
        Get
            Return m_lRegOptions
        End Get
        Set(value As RegexOptions)
            m_lRegOptions = value
        End Set
    End Property

    ''' <summary>
    ''' Returns True even when nothing matched; only empty pattern or text and exceptions from
    ''' building or matching give False.
    ''' </summary>
    Public Function TrySearch(ByVal Text As String) As Boolean
        Dim bIsOK As Boolean = False

        m_oMatches = Nothing
        m_sText = Text

        ' Leaves the matches as Nothing, so MatchCount reads 0 after this early exit.
        If String.IsNullOrEmpty(m_sRegExp) Or String.IsNullOrEmpty(m_sText) Then
            Return bIsOK
        End If
        Try
            m_oRegExp = New Regex(m_sRegExp, m_lRegOptions)
        Catch ex As Exception
            Return bIsOK
        End Try

        Try
            m_oMatches = m_oRegExp.Matches(m_sText)
        Catch ex As Exception
            Return bIsOK
        End Try

        bIsOK = True

        Return bIsOK
    End Function

    Public Function TryReplace(ByVal Text As String, ByVal Value As String) As String
        Dim sResult As String = String.Empty
        Dim sFound As String = String.Empty

        m_oMatches = Nothing
        m_sText = Text

        If String.IsNullOrEmpty(m_sRegExp) Or String.IsNullOrEmpty(m_sText) Then
            Return sResult
        End If
        Try
            m_oRegExp = New Regex(m_sRegExp, m_lRegOptions)
        Catch ex As Exception
            Return sResult
        End Try

        Try
            m_oMatches = m_oRegExp.Matches(m_sText)
        Catch ex As Exception
            Return sResult
        End Try

        ' With no match the text comes back unchanged, whereas empty input or a bad pattern
        ' returns an empty string.
        If (m_oRegExp.IsMatch(m_sText)) Then
            sFound = m_oMatches(0).Groups("Link").Captures(0).Value
            ' Replaces every occurrence of the found text anywhere in the string: for "a X b X"
            ' where Link captured "X" and Value is "Y", the result is "a Y b Y".
            sResult = Replace(m_sText, sFound, Value)
        Else
            sResult = m_sText
        End If
        Return sResult
    End Function

    Public Function TryInject(ByVal Text As String, ByVal Value As String) As String
        Dim sResult As String = String.Empty
        Dim sFound As String = String.Empty

        m_oMatches = Nothing
        m_sText = Text

        If String.IsNullOrEmpty(m_sRegExp) Or String.IsNullOrEmpty(m_sText) Then
            Return sResult
        End If
        Try
            m_oRegExp = New Regex(m_sRegExp, m_lRegOptions)
        Catch ex As Exception
            Return sResult
        End Try

        Try
            m_oMatches = m_oRegExp.Matches(m_sText)
        Catch ex As Exception
            Return sResult
        End Try

        If (m_oRegExp.IsMatch(m_sText)) Then
            sFound = m_oMatches(0).Groups("Link").Captures(0).Value
            ' Puts Value in front of every occurrence of the found text: a found "<a" with Value
            ' "Z" turns "<a><a>" into "Z<a>Z<a>".
            sResult = Replace(m_sText, sFound, Value & sFound)
        Else
            sResult = m_sText
        End If
        Return sResult
    End Function

    Public Function RemoveMatches() As String
        ' Uses the Regex and text from the last Try call and deletes every match in that text.
        Return m_oRegExp.Replace(m_sText, String.Empty)
    End Function

    ''' <summary>
    ''' CharBorder widens each capture on both sides before removal: for text "abcdef" with a
    ''' capture "cd" at index 2, a border of 1 drops indices 1 to 4 and returns "af".
    ''' </summary>
    Public Function RemoveGroup(ByVal MatchIndex As Integer, ByVal GroupName As String, ByVal CharBorder As Integer) As String
        Dim sbResult As New StringBuilder
        Dim i As Integer, j As Integer
        Dim cColl As CaptureCollection
        Dim bFound As Boolean

        ' An out-of-range MatchIndex or missing stored matches make this line throw.
        cColl = m_oMatches(MatchIndex).Groups(GroupName).Captures

        For i = 0 To m_sText.Length - 1
            bFound = False
            For j = 0 To cColl.Count - 1
                ' Each character is tested against every capture, so the work grows with text
                ' length times capture count.
                If i >= cColl.Item(j).Index - CharBorder And i <= cColl.Item(j).Index + cColl.Item(j).Length - 1 + CharBorder Then
                    bFound = True
                    Exit For
                End If
            Next
            If Not bFound Then sbResult.Append(m_sText(i))
        Next

        Return sbResult.ToString
    End Function

    Public ReadOnly Property MatchCount As Integer
        Get
            If m_oMatches Is Nothing Then
                Return 0
            End If

            Return m_oMatches.Count
        End Get
    End Property

    Default Public ReadOnly Property CaptureCount(ByVal MatchIndex As Integer) As Integer
        Get
            ' Indexes outside 0 to MatchCount - 1 return 0 instead of throwing.
            If MatchIndex >= 0 And MatchIndex < MatchCount Then
                If m_oMatches.Item(MatchIndex).Groups.Count > 0 Then
                    ' Group 0 is the whole match; under ExplicitCapture group 1 is the first named
                    ' group.
                    Return m_oMatches.Item(MatchIndex).Groups.Item(1).Captures.Count
                End If
            End If
            Return 0
        End Get
    End Property

    Public ReadOnly Property Match(ByVal lIndex As Integer, ByVal GroupName As String, ByVal CaptureNr As Integer) As String
        Get
            If lIndex < 0 Or lIndex > MatchCount - 1 Then
                Return String.Empty
            End If
            Try
                ' The value is trimmed, and an unknown group or a capture number out of range ends
                ' in the empty string below.
                Match = m_oMatches.Item(lIndex).Groups(GroupName).Captures.Item(CaptureNr).Value.Trim
            Catch ex As Exception
                Match = String.Empty
            End Try
        End Get
    End Property

End Class
