Partial Public Class SyntaxHighlighter

    ' Colour table of the RTF written here: 1 keyword, 2 comment, 3 string, 4 unknown field,
    ' 6 background of an unknown field, 8 background of a known field.
    Private Const cRtfHeader As String = "{\rtf1\ansi\deff0{\fonttbl{\f0 Courier New;}}" &
        "{\colortbl ;\red0\green0\blue255;\red0\green128\blue0;\red163\green21\blue21;\red255\green0\blue0;" &
        "\red128\green128\blue128;\red255\green255\blue160;\red0\green0\blue0;\red200\green255\blue200;}\f0\fs18 "

    ''' <summary>
    ''' Colours VB code: keywords (written in their usual spelling), comments, strings; the
    ''' {!Name} fields inside the text are marked as known or unknown by HighlightFields.
    ''' </summary>
    Private Sub doHighlightRTB(ByVal rtb As RichTextBox, ByVal fields As List(Of String))
        Dim sText As String = rtb.Text
        Dim rtf As New System.Text.StringBuilder(cRtfHeader)
        Dim i As Integer = 0
        While i < sText.Length
            Dim c As Char = sText(i)
            If c = "'"c Then
                Dim lEnd As Integer = sText.IndexOf(vbLf, i)
                If lEnd < 0 Then lEnd = sText.Length
                rtf.Append("\cf2 " & ParseRtfLines(sText.Substring(i, lEnd - i)) & "\cf0 ")
                i = lEnd
            ElseIf c = """"c Then
                Dim lEnd As Integer = sText.IndexOf(""""c, i + 1)
                If lEnd < 0 Then lEnd = sText.Length - 1
                rtf.Append("\cf3 " & HighlightFields(sText.Substring(i, lEnd - i + 1), fields, "\cf3 ") & "\cf0 ")
                i = lEnd + 1
            ElseIf Char.IsLetter(c) OrElse c = "_"c Then
                Dim lEnd As Integer = i
                While lEnd < sText.Length AndAlso (Char.IsLetterOrDigit(sText(lEnd)) OrElse sText(lEnd) = "_"c)
                    lEnd += 1
                End While
                Dim sWord As String = sText.Substring(i, lEnd - i)
                Dim sKeyword As String = Nothing
                If Keywords.TryGetValue(sWord.ToLower(), sKeyword) Then
                    rtf.Append("\cf1 " & sKeyword & "\cf0 ")
                Else
                    rtf.Append(ParseRtf(sWord))
                End If
                i = lEnd
            Else
                Dim lEnd As Integer = i
                While lEnd < sText.Length AndAlso Not (Char.IsLetter(sText(lEnd)) OrElse sText(lEnd) = "_"c OrElse sText(lEnd) = "'"c OrElse sText(lEnd) = """"c)
                    lEnd += 1
                End While
                rtf.Append(ParseRtfLines(sText.Substring(i, lEnd - i)))
                i = lEnd
            End If
        End While
        rtf.Append("}")
        SetRtf(rtb, rtf.ToString())
    End Sub

    ''' <summary>
    ''' Marks the {!ACT.Region.Field} blocks of a text (e.g. a URL template): a field of the
    ''' region that is in the list as known, every other block as unknown.
    ''' </summary>
    Private Sub doHighlightFieldsRTB(ByVal rtb As RichTextBox, ByVal oRegion As ActGlobal.ActRegion, ByVal fields As List(Of String))
        Dim sText As String = rtb.Text
        Dim rtf As New System.Text.StringBuilder(cRtfHeader)
        Dim iStart As Integer = 0
        Dim iField As Integer = sText.IndexOf("{!")
        While iField >= 0
            Dim iClose As Integer = sText.IndexOf("}", iField)
            If iClose < 0 Then Exit While
            rtf.Append(ParseRtfLines(sText.Substring(iStart, iField - iStart)))
            Dim sBlock As String = sText.Substring(iField, iClose - iField + 1)
            If checkFieldName(sBlock.Substring(2, sBlock.Length - 3), oRegion, If(fields, New List(Of String))) Then
                rtf.Append("\highlight8 \cf0 " & ParseRtf(sBlock) & "\highlight0 \cf0 ")
            Else
                rtf.Append("\highlight6 \cf4 " & ParseRtf(sBlock) & "\highlight0 \cf0 ")
            End If
            iStart = iClose + 1
            iField = sText.IndexOf("{!", iStart)
        End While
        rtf.Append(ParseRtfLines(sText.Substring(iStart)) & "}")
        SetRtf(rtb, rtf.ToString())
    End Sub

    ''' <summary>
    ''' Replaces the control's RTF, keeping the caret, the selection and the scroll position.
    ''' </summary>
    Private Sub SetRtf(ByVal rtb As RichTextBox, ByVal sRtf As String)
        Dim lSelStart As Integer = rtb.SelectionStart
        Dim lSelLength As Integer = rtb.SelectionLength
        Dim oScroll As Point = RTBScrollPos(rtb)
        lockRTB(rtb)
        Try
            ' ParseRtf writes "?" as the control symbol \?, which Mono's RTF reader drops.
            rtb.Rtf = sRtf.Replace("\?", "?")
            rtb.Select(Math.Min(lSelStart, rtb.TextLength), lSelLength)
            RTBScrollPos(rtb) = oScroll
        Finally
            unlockRTB(rtb)
            rtb.Invalidate()
        End Try
    End Sub

End Class
