' Serializable settings record holding menu options, two history objects, three field-name
' strings, a case flag, an optional separator defaulting to ";" and a search scope defaulting to
' all contacts.
Namespace OldConfig.ACTReplace2
    <Serializable()> _
    Public Class clConfigACTReplace2
        Public optMenuSettings As clConfiguration.clMenuSettings
        Public historyOldString As clConfiguration.clHistory
        Public historyNewString As clConfiguration.clHistory
        Public Enum enmACTReplaceModus
            AktuelleSuche
            AlleKontakte
        End Enum

        ' Nicht übernommen
        Public sFieldContact As String
        Public sFieldGroup As String
        Public sFieldCompany As String

        Public bCaseSensitiv As Boolean

        Public bSeparator As Boolean
        Public sSeparator As String = ";"

        Public lSuchbereich As enmACTReplaceModus = enmACTReplaceModus.AlleKontakte

        ''' <summary>
        ''' Creates the nested objects so a new instance starts with them set. If one constructor
        ''' throws, the error is shown and the objects after it stay Nothing.
        ''' </summary>
        Public Sub New()
            Try
                optMenuSettings = New clConfiguration.clMenuSettings
                historyOldString = New clConfiguration.clHistory
                historyNewString = New clConfiguration.clHistory
            Catch ex As Exception
                MessageBox.Show(ex.ToString)
            End Try
        End Sub
    End Class
End Namespace
