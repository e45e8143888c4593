' Serializable settings record that holds, for each of contacts, groups and companies, a prefix, a
' digit count, a number field name, a mode and three enable flags. A message flag starts as True.
Namespace OldConfig.AutoNum2
    <Serializable()> _
    Public Class clConfigAutoNum2

        Public sPraefixContact As String
        Public sPraefixGroup As String
        Public sPraefixCompany As String

        Public lStellenContact As Integer
        Public lStellenGroup As Integer
        Public lStellenCompany As Integer

        Public sNumFieldContact As String
        Public sNumFieldGroup As String
        Public sNumFieldCompany As String

        Public Enum enmAutoNumModus
            AktuellerKontakt
            AktuelleSuche
            AlleKontakte
        End Enum

        Public lModusContact As enmAutoNumModus
        Public lModusGroup As enmAutoNumModus
        Public lModusCompany As enmAutoNumModus

        ''' <summary>
        ''' Declared with upper bound 2, so each array holds three flags, matching the three
        ''' enmAutoNumModus members.
        ''' </summary>
        Public lModusEnabledContact(2) As Boolean
        Public lModusEnabledGroup(2) As Boolean
        Public lModusEnabledCompany(2) As Boolean

        Public bMeldung As Boolean = True
        Public optMenuSettings As clConfiguration.clMenuSettings

        Public configRole As Integer = 2

        ''' <summary>
        ''' Only the menu settings need creating; a failure is shown in a box and leaves
        ''' optMenuSettings as Nothing.
        ''' </summary>
        Public Sub New()
            Try
                optMenuSettings = New clConfiguration.clMenuSettings
            Catch ex As Exception
                MessageBox.Show(ex.ToString)
            End Try
        End Sub
    End Class
End Namespace
