'''<summary>
'''  Eine stark typisierte Ressourcenklasse zum Suchen von lokalisierten Zeichenfolgen usw.
'''</summary>
<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0")> _
Friend Class GlobalRes

    Private Shared resourceMan As Global.System.Resources.ResourceManager

    Private Shared resourceCulture As Global.System.Globalization.CultureInfo

    Friend Sub New()
    End Sub

    '''<summary>
    '''  Gibt die zwischengespeicherte ResourceManager-Instanz zurück, die von dieser Klasse verwendet wird.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("TipTap.GlobalRes", GetType(GlobalRes).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property

    '''<summary>
    '''  Überschreibt die CurrentUICulture-Eigenschaft des aktuellen Threads für alle
    '''  Ressourcenzuordnungen, die diese stark typisierte Ressourcenklasse verwenden.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set(ByVal value As Global.System.Globalization.CultureInfo)
            resourceCulture = value
        End Set
    End Property

    Friend Shared ReadOnly Property ACall() As String
        Get
            Return ResourceManager.GetString("ACall", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property Call_Answer() As String
        Get
            Return ResourceManager.GetString("Call_Answer", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property Call_Attempted() As String
        Get
            Return ResourceManager.GetString("Call_Attempted", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property Call_Completed() As String
        Get
            Return ResourceManager.GetString("Call_Completed", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property Call_Drop() As String
        Get
            Return ResourceManager.GetString("Call_Drop", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property Call_Hold() As String
        Get
            Return ResourceManager.GetString("Call_Hold", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property Call_Ignored() As String
        Get
            Return ResourceManager.GetString("Call_Ignored", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property Call_NoResult() As String
        Get
            Return ResourceManager.GetString("Call_NoResult", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property Call_Received() As String
        Get
            Return ResourceManager.GetString("Call_Received", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property Call_Unhold() As String
        Get
            Return ResourceManager.GetString("Call_Unhold", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property Direction_Incoming() As String
        Get
            Return ResourceManager.GetString("Direction_Incoming", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property Direction_Outgoing() As String
        Get
            Return ResourceManager.GetString("Direction_Outgoing", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property Direction_Unknown() As String
        Get
            Return ResourceManager.GetString("Direction_Unknown", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property dnAddress() As String
        Get
            Return ResourceManager.GetString("dnAddress", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property dnCountry() As String
        Get
            Return ResourceManager.GetString("dnCountry", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property dnDate() As String
        Get
            Return ResourceManager.GetString("dnDate", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property dnDirection() As String
        Get
            Return ResourceManager.GetString("dnDirection", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property dnDuration() As String
        Get
            Return ResourceManager.GetString("dnDuration", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property dnExtra() As String
        Get
            Return ResourceManager.GetString("dnExtra", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property dnField() As String
        Get
            Return ResourceManager.GetString("dnField", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property dnIsProtocolled() As String
        Get
            Return ResourceManager.GetString("dnIsProtocolled", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property dnName() As String
        Get
            Return ResourceManager.GetString("dnName", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property dnNote() As String
        Get
            Return ResourceManager.GetString("dnNote", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property dnNumber() As String
        Get
            Return ResourceManager.GetString("dnNumber", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property dnRegion() As String
        Get
            Return ResourceManager.GetString("dnRegion", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property dnSource() As String
        Get
            Return ResourceManager.GetString("dnSource", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property dnStatus() As String
        Get
            Return ResourceManager.GetString("dnStatus", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrorNoDatatSourceForSearchCacheDefined() As String
        Get
            Return ResourceManager.GetString("ErrorNoDatatSourceForSearchCacheDefined", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrorWhileCopyToTheClipboard() As String
        Get
            Return ResourceManager.GetString("ErrorWhileCopyToTheClipboard", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrorWhileGettingCountryCodeForInverseSearch() As String
        Get
            Return ResourceManager.GetString("ErrorWhileGettingCountryCodeForInverseSearch", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrorWhileInverseSearch() As String
        Get
            Return ResourceManager.GetString("ErrorWhileInverseSearch", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrorWhileRemovingCallItem() As String
        Get
            Return ResourceManager.GetString("ErrorWhileRemovingCallItem", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrorWhileReverseLookup() As String
        Get
            Return ResourceManager.GetString("ErrorWhileReverseLookup", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrorWhileShowingResultOfInverseSearch() As String
        Get
            Return ResourceManager.GetString("ErrorWhileShowingResultOfInverseSearch", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property iconTipTap() As System.Drawing.Icon
        Get
            Dim obj As Object = ResourceManager.GetObject("iconTipTap", resourceCulture)
            Return CType(obj, System.Drawing.Icon)
        End Get
    End Property

    Friend Shared ReadOnly Property msgACTDatabaseNotInTheConfiguartionOfTipTap() As String
        Get
            Return ResourceManager.GetString("msgACTDatabaseNotInTheConfiguartionOfTipTap", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property msgACTHistoryAlreadyCreated() As String
        Get
            Return ResourceManager.GetString("msgACTHistoryAlreadyCreated", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property msgACTRecordDatabaseIsNotCurrentDatabase() As String
        Get
            Return ResourceManager.GetString("msgACTRecordDatabaseIsNotCurrentDatabase", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property msgANewerVersionExists() As String
        Get
            Return ResourceManager.GetString("msgANewerVersionExists", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property msgBeforeActivateTAPISelectTAPIDevice() As String
        Get
            Return ResourceManager.GetString("msgBeforeActivateTAPISelectTAPIDevice", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property msgDoYouWantToAddDataSources() As String
        Get
            Return ResourceManager.GetString("msgDoYouWantToAddDataSources", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property msgDoYouWantToAddThisACTDatabaseInTheCacheConfiguration() As String
        Get
            Return ResourceManager.GetString("msgDoYouWantToAddThisACTDatabaseInTheCacheConfiguration", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property msgInstallationIsCurrentVersion() As String
        Get
            Return ResourceManager.GetString("msgInstallationIsCurrentVersion", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property msgNoNewerVersionFound() As String
        Get
            Return ResourceManager.GetString("msgNoNewerVersionFound", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property msgOpenWebPageToDownloadNewerVersion() As String
        Get
            Return ResourceManager.GetString("msgOpenWebPageToDownloadNewerVersion", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property msgPleaseOpenACTDatabase() As String
        Get
            Return ResourceManager.GetString("msgPleaseOpenACTDatabase", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property msgPleaseRestartTipTap() As String
        Get
            Return ResourceManager.GetString("msgPleaseRestartTipTap", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property msgPleaseStartACTFirst() As String
        Get
            Return ResourceManager.GetString("msgPleaseStartACTFirst", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property msgShouldTryCreateHistory() As String
        Get
            Return ResourceManager.GetString("msgShouldTryCreateHistory", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property msgShouldTryShowACTRecord() As String
        Get
            Return ResourceManager.GetString("msgShouldTryShowACTRecord", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property msgTheValueWasCopiedInTheClipboard() As String
        Get
            Return ResourceManager.GetString("msgTheValueWasCopiedInTheClipboard", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property NoTAPIDevice() As String
        Get
            Return ResourceManager.GetString("NoTAPIDevice", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ProductDisplayName() As String
        Get
            Return ResourceManager.GetString("ProductDisplayName", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property State_Connected() As String
        Get
            Return ResourceManager.GetString("State_Connected", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property State_Disconnected() As String
        Get
            Return ResourceManager.GetString("State_Disconnected", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property State_NewIncoming() As String
        Get
            Return ResourceManager.GetString("State_NewIncoming", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property State_NewOutgoing() As String
        Get
            Return ResourceManager.GetString("State_NewOutgoing", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property State_OnHold() As String
        Get
            Return ResourceManager.GetString("State_OnHold", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property State_Unknown() As String
        Get
            Return ResourceManager.GetString("State_Unknown", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtACTShowEntityInAct() As String
        Get
            Return ResourceManager.GetString("txtACTShowEntityInAct", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtComment() As String
        Get
            Return ResourceManager.GetString("txtComment", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtCopyright() As String
        Get
            Return ResourceManager.GetString("txtCopyright", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtCopyrightComplete() As String
        Get
            Return ResourceManager.GetString("txtCopyrightComplete", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtCreateACTHistory() As String
        Get
            Return ResourceManager.GetString("txtCreateACTHistory", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtDeletingItems() As String
        Get
            Return ResourceManager.GetString("txtDeletingItems", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtExternalCommand() As String
        Get
            Return ResourceManager.GetString("txtExternalCommand", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtGettingCurrentACTContact() As String
        Get
            Return ResourceManager.GetString("txtGettingCurrentACTContact", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtInfoAbout() As String
        Get
            Return ResourceManager.GetString("txtInfoAbout", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtInverseSearchX() As String
        Get
            Return ResourceManager.GetString("txtInverseSearchX", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtLicenseNumber() As String
        Get
            Return ResourceManager.GetString("txtLicenseNumber", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtLicenseRunsUntil() As String
        Get
            Return ResourceManager.GetString("txtLicenseRunsUntil", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtLicenseType() As String
        Get
            Return ResourceManager.GetString("txtLicenseType", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtRegistrationCode() As String
        Get
            Return ResourceManager.GetString("txtRegistrationCode", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtRemainingDuration() As String
        Get
            Return ResourceManager.GetString("txtRemainingDuration", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtRemainingExecutions() As String
        Get
            Return ResourceManager.GetString("txtRemainingExecutions", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtSource() As String
        Get
            Return ResourceManager.GetString("txtSource", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtSpeechACallFromX() As String
        Get
            Return ResourceManager.GetString("txtSpeechACallFromX", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtSpeechAnOutgoingCallToX() As String
        Get
            Return ResourceManager.GetString("txtSpeechAnOutgoingCallToX", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtSpeechAnUnknownCall() As String
        Get
            Return ResourceManager.GetString("txtSpeechAnUnknownCall", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtSpeechAnUnknownOutgoingCall() As String
        Get
            Return ResourceManager.GetString("txtSpeechAnUnknownOutgoingCall", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtSpeechFrom() As String
        Get
            Return ResourceManager.GetString("txtSpeechFrom", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtSpeechIn() As String
        Get
            Return ResourceManager.GetString("txtSpeechIn", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtSpeechVia() As String
        Get
            Return ResourceManager.GetString("txtSpeechVia", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtStartingProgram() As String
        Get
            Return ResourceManager.GetString("txtStartingProgram", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtSystemNumber() As String
        Get
            Return ResourceManager.GetString("txtSystemNumber", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtUnknown() As String
        Get
            Return ResourceManager.GetString("txtUnknown", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtUnknownCommand() As String
        Get
            Return ResourceManager.GetString("txtUnknownCommand", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtUpdatingSearchCache() As String
        Get
            Return ResourceManager.GetString("txtUpdatingSearchCache", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtVersion() As String
        Get
            Return ResourceManager.GetString("txtVersion", resourceCulture)
        End Get
    End Property
End Class
