' Stand-in for the KundenInfo COM server (KundenInfo4.KIServer), which is not available here. It works from
' its own definition file KundenInfo4.xml (beside this assembly, or the file named by the environment variable
' KUNDENINFO4_DEFINITIONS): each <page url="..."> holds an HTML template whose [[command]] placeholders are the
' commands the caller resolves; the values are put in and the page is written to a temp file.
Namespace KundenInfo4

    Public Class KIServer

        Private m_sTempFile As String = String.Empty
        Private m_sErrorMessage As String = String.Empty

        Public ReadOnly Property TempFile As String
            Get
                Return m_sTempFile
            End Get
        End Property

        Public ReadOnly Property HasAnError As Boolean
            Get
                Return m_sErrorMessage.Length > 0
            End Get
        End Property

        Public ReadOnly Property ErrorMessage As String
            Get
                Return m_sErrorMessage
            End Get
        End Property

        ''' <summary>The page's commands in template order, joined by "||"; empty with an error for an unknown URL.</summary>
        Public Function GetCommands(ByVal KIUrl As String) As String
            m_sErrorMessage = String.Empty
            Dim sTemplate As String = GetTemplate(KIUrl)
            If sTemplate Is Nothing Then Return String.Empty
            Return String.Join("||", Placeholders(sTemplate))
        End Function

        ''' <summary>Fills the page's template with Values (joined by "||", in the order of Commands) and writes it
        ''' (Windows-1252) to a new temp file, whose path TempFile then holds.</summary>
        Public Function TryCreateTempFile(ByVal KIUrl As String, ByVal Commands As String, ByVal Values As String) As Boolean
            m_sErrorMessage = String.Empty
            m_sTempFile = String.Empty
            Dim sTemplate As String = GetTemplate(KIUrl)
            If sTemplate Is Nothing Then Return False
            Dim aCommands() As String = Commands.Split(New String() {"||"}, StringSplitOptions.None)
            Dim aValues() As String = Values.Split(New String() {"||"}, StringSplitOptions.None)
            For Each sCommand As String In Placeholders(sTemplate)
                Dim i As Integer = Array.IndexOf(aCommands, sCommand)
                If i < 0 OrElse i >= aValues.Length Then
                    m_sErrorMessage = String.Format("No value for the command '{0}' of '{1}'.", sCommand, KIUrl)
                    Return False
                End If
                sTemplate = sTemplate.Replace("[[" & sCommand & "]]", Net.WebUtility.HtmlEncode(aValues(i)))
            Next
            Try
                m_sTempFile = IO.Path.Combine(IO.Path.GetTempPath(), "KI_" & Guid.NewGuid().ToString("N") & ".htm")
                IO.File.WriteAllText(m_sTempFile, sTemplate, Text.Encoding.GetEncoding(1252))
            Catch ex As Exception
                m_sErrorMessage = ex.Message
                m_sTempFile = String.Empty
                Return False
            End Try
            Return True
        End Function

        Private Shared Function Placeholders(ByVal sTemplate As String) As List(Of String)
            Return Text.RegularExpressions.Regex.Matches(sTemplate, "\[\[(.+?)\]\]").Cast(Of Text.RegularExpressions.Match)() _
                .Select(Function(m) m.Groups(1).Value).Distinct().ToList()
        End Function

        Private Function GetTemplate(ByVal KIUrl As String) As String
            Dim sFile As String = Environment.GetEnvironmentVariable("KUNDENINFO4_DEFINITIONS")
            If String.IsNullOrEmpty(sFile) Then
                sFile = IO.Path.Combine(IO.Path.GetDirectoryName(New Uri(GetType(KIServer).Assembly.CodeBase).LocalPath), "KundenInfo4.xml")
            End If
            Try
                Dim oPage = XDocument.Load(sFile).Root.Elements("page").FirstOrDefault(Function(p) String.Equals(CStr(p.Attribute("url")), KIUrl, StringComparison.OrdinalIgnoreCase))
                If oPage IsNot Nothing Then Return oPage.Value
                m_sErrorMessage = String.Format("Unknown KIUrl '{0}'.", KIUrl)
            Catch ex As Exception
                m_sErrorMessage = ex.Message
            End Try
            Return Nothing
        End Function

    End Class

End Namespace
