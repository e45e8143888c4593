' Stand-in for the reverse lookup web services (phone directories on other machines): answers
' GET /?number=N on http://127.0.0.1:PORT/ from its own directory file with one HTML entry per match
' (<div class="entry"><span class="name">..</span><span class="address">..</span></div>), or none.
' Usage: ReverseLookup.exe [port, 8977] [directory file, ReverseLookup.txt beside the program]
Imports System.Net
Imports System.Text

Public Module Service

    Public Sub Main(ByVal Args() As String)
        Dim iPort As Integer = If(Args.Length > 0, CInt(Args(0)), 8977)
        Dim sFile As String = If(Args.Length > 1, Args(1), IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ReverseLookup.txt"))
        Dim oListener As New HttpListener
        oListener.Prefixes.Add(String.Format("http://127.0.0.1:{0}/", iPort))
        oListener.Start()
        Console.WriteLine("Reverse lookup on http://127.0.0.1:{0}/?number=", iPort)
        Do
            Dim oContext As HttpListenerContext = oListener.GetContext()
            Dim sNumber As String = Normalize(If(oContext.Request.QueryString("number"), ""))
            Dim oPage As New StringBuilder("<html><body>")
            For Each sLine As String In IO.File.ReadAllLines(sFile, Encoding.UTF8)
                Dim sParts() As String = sLine.Split(";"c)
                If sLine.StartsWith("#") OrElse sParts.Length < 5 OrElse sNumber.Length = 0 Then Continue For
                If Normalize(sParts(0)) <> sNumber Then Continue For
                oPage.AppendFormat("<div class=""entry""><span class=""name"">{0}</span><span class=""address"">{1}, {2} {3}</span></div>",
                    WebUtility.HtmlEncode(sParts(1)), WebUtility.HtmlEncode(sParts(2)), WebUtility.HtmlEncode(sParts(3)), WebUtility.HtmlEncode(sParts(4)))
            Next
            oPage.Append("</body></html>")
            Dim aBytes() As Byte = Encoding.UTF8.GetBytes(oPage.ToString)
            oContext.Response.ContentType = "text/html; charset=utf-8"
            oContext.Response.ContentLength64 = aBytes.Length
            oContext.Response.OutputStream.Write(aBytes, 0, aBytes.Length)
            oContext.Response.Close()
        Loop
    End Sub

    ''' <summary>Digits only, in national form: +49 40 123 and 004940123 become 040123.</summary>
    Private Function Normalize(ByVal Number As String) As String
        Dim sDigits As String = New String(Number.Replace("+", "00").Where(AddressOf Char.IsDigit).ToArray())
        If sDigits.StartsWith("0049") Then sDigits = "0" & sDigits.Substring(4)
        Return sDigits
    End Function

End Module
