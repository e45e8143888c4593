''' <summary>
''' Scans clipboard text line by line through one shared NumberAnalyzer and reports whether any line
''' gives a filtered number longer than five characters; the analyzer keeps the last analyzed line,
''' so read Number after ScanForNumber.
''' </summary>
Public Class ClipboardManager

    Private oNumber As New NumberAnalyzer

    Public ReadOnly Property Number() As NumberAnalyzer
        Get
            Number = oNumber
        End Get
    End Property

    Public Function ScanForNumber() As Boolean

        Dim x As Integer
        Dim sData() As String

        Dim oData As System.Windows.Forms.IDataObject = System.Windows.Forms.Clipboard.GetDataObject

        If oData Is Nothing Then Return False

        If oData.GetDataPresent("System.String", True) Then
            Dim lText As String = CStr(oData.GetData("System.String", True))

            If lText.Length <= 0 Or lText.Length >= 255 Then Return False

            ' CR and LF each split separately, so "a" CRLF "b" gives an empty middle entry,
            ' skipped below.
            sData = lText.Split(vbCrLf.ToCharArray())


            For x = 0 To sData.Length - 1
                If sData(x).Trim.Length > 0 Then
                    oNumber.Analyze(sData(x).Trim)
                    If oNumber.FilterdNumber.Length > 5 Then Return True
                End If
            Next

            ' Nothing here converts to False.
            Return Nothing
        Else
            Return Nothing
        End If
    End Function

End Class
