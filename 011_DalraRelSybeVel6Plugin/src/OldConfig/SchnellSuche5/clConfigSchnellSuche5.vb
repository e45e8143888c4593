' Holds the serializable quick-search settings: the search term history, the list of fields to
' search, menu shortcut keys, and the chosen quick-search and replace modes.
Namespace OldConfig.SchnellSuche5

    <Serializable()> Public Class clConfigSchnellSuche5

        Public optHistory As New clConfiguration.clHistory 'optHistory
        Public optSuchFelder As New SchnellSuche5.clSuchFelder 'OptSuchFelder
        Public optMenuSettings As New clConfiguration.clMenuSettings 'optMenuSettings

        Public Sub New()
            ' Two default fields are added here, so a new instance starts with Count 2.
            optSuchFelder.Add("FULLNAME")
            optSuchFelder.Add("COMPANYNAME")
        End Sub

        'Enum zum Zwischenspeichern der Einstellungen im Browser
        Public Enum enmSchnellSucheModus
            Phrase
            EinWort
            AlleWoerter
        End Enum

        Public lSchnellSucheModus As enmSchnellSucheModus = enmSchnellSucheModus.Phrase
        Public lACTSuchModus As clPlugin.enmACTSuchModus = clPlugin.enmACTSuchModus.SucheErsetzen

    End Class

End Namespace
