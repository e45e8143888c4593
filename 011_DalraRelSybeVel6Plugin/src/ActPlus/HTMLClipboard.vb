''' <summary>
''' Builds the clipboard's HTML format ("HTML Format"): a header with the byte offsets of the
''' document and of the fragment, then the document around the fragment.
''' </summary>
Public Class HTMLClipboard

    Private Const cHeader As String = "Version:0.9" & vbCrLf & "StartHTML:{0:D10}" & vbCrLf & "EndHTML:{1:D10}" & vbCrLf &
                                      "StartFragment:{2:D10}" & vbCrLf & "EndFragment:{3:D10}" & vbCrLf
    Private Const cStartFragment As String = "<html><body>" & vbCrLf & "<!--StartFragment-->"
    Private Const cEndFragment As String = "<!--EndFragment-->" & vbCrLf & "</body></html>"

    ''' <summary>
    ''' The text to put on the clipboard as DataFormats.Html for the HTML fragment. The offsets
    ''' count UTF-8 bytes, as the format asks.
    ''' </summary>
    Public Shared Function GetHTMLClipboardObject(ByVal sHTMLFragment As String) As String
        Dim oEncoding As Text.Encoding = Text.Encoding.UTF8
        Dim lHeaderLength As Integer = String.Format(cHeader, 0, 0, 0, 0).Length
        Dim lStartFragment As Integer = lHeaderLength + oEncoding.GetByteCount(cStartFragment)
        Dim lEndFragment As Integer = lStartFragment + oEncoding.GetByteCount(sHTMLFragment)
        Dim lEndHTML As Integer = lEndFragment + oEncoding.GetByteCount(cEndFragment)
        Return String.Format(cHeader, lHeaderLength, lEndHTML, lStartFragment, lEndFragment) & cStartFragment & sHTMLFragment & cEndFragment
    End Function

End Class
