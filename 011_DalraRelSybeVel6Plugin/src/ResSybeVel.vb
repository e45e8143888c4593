' Exposes each entry of one embedded resource set as a Shared read-only property, so callers read
' a named member instead of passing key strings around. Every getter goes through the
' ResourceManager property, which builds a single ResourceManager on the first entry read and
' keeps it in resourceMan for all later reads. String entries come back from GetString, and image
' entries come back from GetObject followed by a cast. Every lookup passes resourceCulture, which
' stays Nothing until the Culture setter runs, so by default the calling thread's CurrentUICulture
' chooses the text. No call order is required, and a Culture change takes effect on the next entry
' read.
Option Strict On
Option Explicit On

''' <summary>
''' This class gives read-only access to the entries of the embedded resource set
''' DalraRel.SybeVel6.Plugin.ResSybeVel. Every member is Shared. Each property call does a
''' fresh lookup, and nothing but the ResourceManager itself is kept here. DebuggerNonUserCode
''' makes the debugger step over these members when only user code is debugged.
''' </summary>
<Global.System.Diagnostics.DebuggerNonUserCode(),
 Global.System.CodeDom.Compiler.GeneratedCode("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")>
Friend Class ResSybeVel
    ''' <summary>
    ''' Each getter passes its own property name as the key, so a property and its resource entry
    ''' must be renamed together. GetString returns Nothing for a key the resource set does not
    ''' contain, and the caller receives that Nothing rather than an exception.
    ''' </summary>
    Friend Shared ReadOnly Property _of_() As String
        Get
            ' The leading and trailing underscores are part of the key, so the lookup string must
            ' keep them exactly as they are.
            Return ResourceManager.GetString("_of_", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property Activity() As String
        Get
            ' With resourceCulture still Nothing, the ResourceManager uses the current thread's
            ' CurrentUICulture. When that culture's resources lack this key, it falls back through
            ' the parent cultures to the neutral resources.
            Return ResourceManager.GetString("Activity", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' Each read is a new lookup, but a string a caller has already stored keeps its old text after
    ''' a Culture change. Code that shows this text must read the property again to pick up the new
    ''' language.
    ''' </summary>
    Friend Shared ReadOnly Property cmdRemoveText() As String
        Get
            Return ResourceManager.GetString("cmdRemoveText", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property cmdXmlSaveText() As String
        Get
            Return ResourceManager.GetString("cmdXmlSaveText", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' Companies and Company read two distinct entries. Nothing here derives one from the other, so
    ''' every culture's resource file needs both.
    ''' </summary>
    Friend Shared ReadOnly Property Companies() As String
        Get
            Return ResourceManager.GetString("Companies", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property Company() As String
        Get
            Return ResourceManager.GetString("Company", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' CompanyField and CompanyFields are separate keys as well. A missing entry in one culture
    ''' falls back on its own, without affecting the other.
    ''' </summary>
    Friend Shared ReadOnly Property CompanyField() As String
        Get
            Return ResourceManager.GetString("CompanyField", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property CompanyFields() As String
        Get
            Return ResourceManager.GetString("CompanyFields", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property CompanyList() As String
        Get
            Return ResourceManager.GetString("CompanyList", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property CompanyView() As String
        Get
            Return ResourceManager.GetString("CompanyView", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' The Contact entries mirror the six Company keys: the singular form, Field, Fields, List, the
    ''' plural form and View. Group and Opportunity follow the same six-key pattern further down.
    ''' </summary>
    Friend Shared ReadOnly Property Contact() As String
        Get
            Return ResourceManager.GetString("Contact", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ContactField() As String
        Get
            Return ResourceManager.GetString("ContactField", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ContactFields() As String
        Get
            Return ResourceManager.GetString("ContactFields", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ContactList() As String
        Get
            Return ResourceManager.GetString("ContactList", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property Contacts() As String
        Get
            Return ResourceManager.GetString("Contacts", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ContactView() As String
        Get
            Return ResourceManager.GetString("ContactView", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' The three DemoText getters differ only in the key they pass. Each returns its own entry
    ''' unchanged, with no formatting applied here.
    ''' </summary>
    Friend Shared ReadOnly Property DemoTextACTReplace() As String
        Get
            Return ResourceManager.GetString("DemoTextACTReplace", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property DemoTextAutoNum() As String
        Get
            Return ResourceManager.GetString("DemoTextAutoNum", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' DemoTextTitel uses this spelling in both the property name and the key. Changing the
    ''' spelling on only one side makes the lookup return Nothing.
    ''' </summary>
    Friend Shared ReadOnly Property DemoTextTitel() As String
        Get
            Return ResourceManager.GetString("DemoTextTitel", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' Description entries exist for six suffixes only. ACTPlus, ACTRemote, KundenInfo and TipTap
    ''' have dn and mod entries but no description entry, so there is no description property to
    ''' call for them.
    ''' </summary>
    Friend Shared ReadOnly Property descriptionACTReplace() As String
        Get
            Return ResourceManager.GetString("descriptionACTReplace", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property descriptionAutoData() As String
        Get
            Return ResourceManager.GetString("descriptionAutoData", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property descriptionAutoNum() As String
        Get
            Return ResourceManager.GetString("descriptionAutoNum", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property descriptionBrowserTab() As String
        Get
            Return ResourceManager.GetString("descriptionBrowserTab", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property descriptionSchnellSuche() As String
        Get
            Return ResourceManager.GetString("descriptionSchnellSuche", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property descriptionUmkreisSuche() As String
        Get
            Return ResourceManager.GetString("descriptionUmkreisSuche", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' The dn group and the later mod group cover the same ten suffixes, from ACTPlus to
    ''' UmkreisSuche. A suffix added to one group has no counterpart in the other until a property
    ''' and an entry are added there too.
    ''' </summary>
    Friend Shared ReadOnly Property dnACTPlus() As String
        Get
            Return ResourceManager.GetString("dnACTPlus", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property dnACTRemote() As String
        Get
            Return ResourceManager.GetString("dnACTRemote", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property dnACTReplace() As String
        Get
            Return ResourceManager.GetString("dnACTReplace", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property dnAutoData() As String
        Get
            Return ResourceManager.GetString("dnAutoData", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property dnAutoNum() As String
        Get
            Return ResourceManager.GetString("dnAutoNum", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property dnBrowserTab() As String
        Get
            Return ResourceManager.GetString("dnBrowserTab", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property dnKundenInfo() As String
        Get
            Return ResourceManager.GetString("dnKundenInfo", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property dnSchnellSuche() As String
        Get
            Return ResourceManager.GetString("dnSchnellSuche", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property dnTipTap() As String
        Get
            Return ResourceManager.GetString("dnTipTap", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property dnUmkreisSuche() As String
        Get
            Return ResourceManager.GetString("dnUmkreisSuche", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' GetString throws InvalidOperationException when the stored value is not a string. An entry
    ''' whose type is changed in the resource file therefore breaks its getter at run time, not at
    ''' build time.
    ''' </summary>
    Friend Shared ReadOnly Property errUnableToInitRegistration() As String
        Get
            Return ResourceManager.GetString("errUnableToInitRegistration", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property errUnableToLoadOldSybeVelPrefs() As String
        Get
            Return ResourceManager.GetString("errUnableToLoadOldSybeVelPrefs", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' The key keeps the same spelling as the property name, errUnbaleToLoadStatusForm. Both must
    ''' change together, or the getter returns Nothing.
    ''' </summary>
    Friend Shared ReadOnly Property errUnbaleToLoadStatusForm() As String
        Get
            Return ResourceManager.GetString("errUnbaleToLoadStatusForm", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property errUnexpectedErrorOccurred() As String
        Get
            Return ResourceManager.GetString("errUnexpectedErrorOccurred", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property errWhileInitializingACTPatcher() As String
        Get
            Return ResourceManager.GetString("errWhileInitializingACTPatcher", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property errWhileInitializingMenuItemsOrConfigurationOrInfo() As String
        Get
            Return ResourceManager.GetString("errWhileInitializingMenuItemsOrConfigurationOrInfo", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property errWhileLoadingOldXPrefs() As String
        Get
            Return ResourceManager.GetString("errWhileLoadingOldXPrefs", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property errWhileShowingConfigForm() As String
        Get
            Return ResourceManager.GetString("errWhileShowingConfigForm", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' The Group getters start the third run of the six-key pattern. As with the others, no value
    ''' is cached per property, so every read asks the shared ResourceManager again.
    ''' </summary>
    Friend Shared ReadOnly Property Group() As String
        Get
            Return ResourceManager.GetString("Group", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property GroupField() As String
        Get
            Return ResourceManager.GetString("GroupField", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property GroupFields() As String
        Get
            Return ResourceManager.GetString("GroupFields", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property GroupList() As String
        Get
            Return ResourceManager.GetString("GroupList", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property Groups() As String
        Get
            Return ResourceManager.GetString("Groups", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property GroupView() As String
        Get
            Return ResourceManager.GetString("GroupView", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' History has no Field, List or View companions among these entries, unlike the four record
    ''' groups.
    ''' </summary>
    Friend Shared ReadOnly Property History() As String
        Get
            Return ResourceManager.GetString("History", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' GetObject returns Object. Under Option Strict On, that Object cannot be assigned to an Icon
    ''' without the explicit CType below.
    ''' </summary>
    Friend Shared ReadOnly Property IconActEnterprise() As System.Drawing.Icon
        Get
            ' The call is split over three lines only for layout. It is the same key-and-culture
            ' lookup as the one-line form in IconSybeVel.
            Dim obj As Object = ResourceManager.GetObject(
                "IconActEnterprise", resourceCulture
            )
            ' CType turns a Nothing result into Nothing for the Icon. A stored value of any type
            ' other than Icon raises InvalidCastException here.
            Return CType(obj, System.Drawing.Icon)
        End Get
    End Property

    Friend Shared ReadOnly Property IconSybeVel() As System.Drawing.Icon
        Get
            ' IconSybeVel follows the same culture rules as the string getters, so a
            ' culture-specific resource file can carry its own icon under this key.
            Dim obj As Object = ResourceManager.GetObject("IconSybeVel", resourceCulture)
            Return CType(obj, System.Drawing.Icon)
        End Get
    End Property

    Friend Shared ReadOnly Property ItemLoadDialogTitle() As String
        Get
            Return ResourceManager.GetString("ItemLoadDialogTitle", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ItemLoadGroupTitle() As String
        Get
            Return ResourceManager.GetString("ItemLoadGroupTitle", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ItemLoadTitle() As String
        Get
            Return ResourceManager.GetString("ItemLoadTitle", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ItemSaveDialogTitle() As String
        Get
            Return ResourceManager.GetString("ItemSaveDialogTitle", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ListeNichtGeladen() As String
        Get
            Return ResourceManager.GetString("ListeNichtGeladen", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' The four Logo getters differ only in key, and the digits are simply part of each key. Each
    ''' returns whatever Bitmap is stored under its key, and nothing here checks or converts the
    ''' image.
    ''' </summary>
    Friend Shared ReadOnly Property Logo16_SybeVel() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(
                "Logo16_SybeVel", resourceCulture
            )
            ' A missing entry gives Nothing and a non-Bitmap value gives InvalidCastException, the
            ' same as for the Icon getters.
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property Logo24_SybeVel() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(
                "Logo24_SybeVel", resourceCulture
            )
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property Logo32_SybeVel() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(
                "Logo32_SybeVel", resourceCulture
            )
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property Logo48_SybeVel() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(
                "Logo48_SybeVel", resourceCulture
            )
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    ''' <summary>
    ''' mnuCompany and Company are two separate entries, so the menu text and the record name can
    ''' differ in any culture without affecting each other.
    ''' </summary>
    Friend Shared ReadOnly Property mnuCompany() As String
        Get
            Return ResourceManager.GetString("mnuCompany", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property mnuContact() As String
        Get
            Return ResourceManager.GetString("mnuContact", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property mnuEdit() As String
        Get
            Return ResourceManager.GetString("mnuEdit", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property mnuFile() As String
        Get
            Return ResourceManager.GetString("mnuFile", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property mnuGroup() As String
        Get
            Return ResourceManager.GetString("mnuGroup", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property mnuHelp() As String
        Get
            Return ResourceManager.GetString("mnuHelp", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' The four mnuLookup keys match the four record kinds: Company, Contact, Group and
    ''' Opportunity.
    ''' </summary>
    Friend Shared ReadOnly Property mnuLookupCompany() As String
        Get
            Return ResourceManager.GetString("mnuLookupCompany", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property mnuLookupContact() As String
        Get
            Return ResourceManager.GetString("mnuLookupContact", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property mnuLookupGroup() As String
        Get
            Return ResourceManager.GetString("mnuLookupGroup", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property mnuLookupOpportunity() As String
        Get
            Return ResourceManager.GetString("mnuLookupOpportunity", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property mnuOpportunity() As String
        Get
            Return ResourceManager.GetString("mnuOpportunity", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property mnuReport() As String
        Get
            Return ResourceManager.GetString("mnuReport", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property mnuSchedule() As String
        Get
            Return ResourceManager.GetString("mnuSchedule", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property mnuTools() As String
        Get
            Return ResourceManager.GetString("mnuTools", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' mnuView is independent of the CompanyView, ContactView, GroupView and OpportunityView
    ''' entries. Each is looked up by its own key.
    ''' </summary>
    Friend Shared ReadOnly Property mnuView() As String
        Get
            Return ResourceManager.GetString("mnuView", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property mnuWindow() As String
        Get
            Return ResourceManager.GetString("mnuWindow", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property mnuWrite() As String
        Get
            Return ResourceManager.GetString("mnuWrite", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' The mod getters read the second set of the ten suffixes used by the dn getters, with the
    ''' same key-equals-name rule.
    ''' </summary>
    Friend Shared ReadOnly Property modACTPlus() As String
        Get
            Return ResourceManager.GetString("modACTPlus", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property modACTRemote() As String
        Get
            Return ResourceManager.GetString("modACTRemote", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property modACTReplace() As String
        Get
            Return ResourceManager.GetString("modACTReplace", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property modAutoData() As String
        Get
            Return ResourceManager.GetString("modAutoData", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property modAutoNum() As String
        Get
            Return ResourceManager.GetString("modAutoNum", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property modBrowserTab() As String
        Get
            Return ResourceManager.GetString("modBrowserTab", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property modKundenInfo() As String
        Get
            Return ResourceManager.GetString("modKundenInfo", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property modSchnellSuche() As String
        Get
            Return ResourceManager.GetString("modSchnellSuche", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property modTipTap() As String
        Get
            Return ResourceManager.GetString("modTipTap", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property modUmkreisSuche() As String
        Get
            Return ResourceManager.GetString("modUmkreisSuche", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property msgClearingConfiguration() As String
        Get
            Return ResourceManager.GetString("msgClearingConfiguration", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' msgColudNotFindANewerVersion keeps this spelling in both the name and the key, and so does
    ''' msgDoYouRealyWantToDeleteAllPrefs below. Renaming either side alone breaks the lookup.
    ''' </summary>
    Friend Shared ReadOnly Property msgColudNotFindANewerVersion() As String
        Get
            Return ResourceManager.GetString("msgColudNotFindANewerVersion", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property msgDoYouRealyWantToDeleteAllPrefs() As String
        Get
            Return ResourceManager.GetString("msgDoYouRealyWantToDeleteAllPrefs", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' The argument list wraps across lines. The key and culture passed are the same pair used by
    ''' every other getter.
    ''' </summary>
    Friend Shared ReadOnly Property msgDoYouWantToResetTheSavedNumberNow() As String
        Get
            Return ResourceManager.GetString("msgDoYouWantToResetTheSavedNumberNow",
                                                resourceCulture
            )
        End Get
    End Property

    ''' <summary>
    ''' The key string starts on its own line, but it must still equal the property name character
    ''' for character.
    ''' </summary>
    Friend Shared ReadOnly Property msgLicenseNotCompatibleToProductVersion() As String
        Get
            Return ResourceManager.GetString(
                "msgLicenseNotCompatibleToProductVersion", resourceCulture
            )
        End Get
    End Property

    Friend Shared ReadOnly Property msgPrefsWereLoadedFromDatabase() As String
        Get
            Return ResourceManager.GetString("msgPrefsWereLoadedFromDatabase", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property msgRefreshMenuItems() As String
        Get
            Return ResourceManager.GetString("msgRefreshMenuItems", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property msgRefreshXConfiguration() As String
        Get
            Return ResourceManager.GetString("msgRefreshXConfiguration", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property msgShouldOpenWebsiteForDownload() As String
        Get
            Return ResourceManager.GetString("msgShouldOpenWebsiteForDownload", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' msgThereIsANewerVersion and msgThisInstallationIsTheLatestVersion are independent entries.
    ''' This class has no logic that chooses between them.
    ''' </summary>
    Friend Shared ReadOnly Property msgThereIsANewerVersion() As String
        Get
            Return ResourceManager.GetString("msgThereIsANewerVersion", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property msgTheValueWasCopiedToTheClipboard() As String
        Get
            Return ResourceManager.GetString("msgTheValueWasCopiedToTheClipboard",
                                                resourceCulture
            )
        End Get
    End Property

    Friend Shared ReadOnly Property msgThisInstallationIsTheLatestVersion() As String
        Get
            Return ResourceManager.GetString("msgThisInstallationIsTheLatestVersion",
                                                resourceCulture
            )
        End Get
    End Property

    Friend Shared ReadOnly Property Note() As String
        Get
            Return ResourceManager.GetString("Note", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' The Opportunity group completes the four six-key runs, with the plural Opportunities sorted
    ''' ahead of the singular.
    ''' </summary>
    Friend Shared ReadOnly Property Opportunities() As String
        Get
            Return ResourceManager.GetString("Opportunities", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property Opportunity() As String
        Get
            Return ResourceManager.GetString("Opportunity", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property OpportunityField() As String
        Get
            Return ResourceManager.GetString("OpportunityField", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property OpportunityFields() As String
        Get
            Return ResourceManager.GetString("OpportunityFields", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property OpportunityList() As String
        Get
            Return ResourceManager.GetString("OpportunityList", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property OpportunityView() As String
        Get
            Return ResourceManager.GetString("OpportunityView", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' The ProductName getters return display text only. Nothing in this class compares or parses
    ''' these values.
    ''' </summary>
    Friend Shared ReadOnly Property ProductNameACTEnterprise() As String
        Get
            Return ResourceManager.GetString("ProductNameACTEnterprise", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' The wrapped call still passes the unchanged key and the shared culture, exactly as the
    ''' single-line getters do.
    ''' </summary>
    Friend Shared ReadOnly Property ProductNameACTEnterpriseComponents() As String
        Get
            Return ResourceManager.GetString("ProductNameACTEnterpriseComponents",
                                                resourceCulture
            )
        End Get
    End Property

    Friend Shared ReadOnly Property ProductNameSybeVel() As String
        Get
            Return ResourceManager.GetString("ProductNameSybeVel", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ProductNameSybeVelPlus() As String
        Get
            Return ResourceManager.GetString("ProductNameSybeVelPlus", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ProductNameSybeVelPlusComponents() As String
        Get
            Return ResourceManager.GetString("ProductNameSybeVelPlusComponents",
                                                resourceCulture
            )
        End Get
    End Property

    Friend Shared ReadOnly Property ProductNameMSAddonRentPackage() As String
        Get
            Return ResourceManager.GetString("ProductNameMSAddonRentPackage", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property regionUnknown() As String
        Get
            Return ResourceManager.GetString("regionUnknown", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' removeItem and removeItems are separate entries. This class does not choose between them by
    ''' count, so each getter simply returns its own text.
    ''' </summary>
    Friend Shared ReadOnly Property removeItem() As String
        Get
            Return ResourceManager.GetString("removeItem", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property removeItems() As String
        Get
            Return ResourceManager.GetString("removeItems", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' Together with tipSybeVelPreferences, this getter has a matching txt entry, txtSybeVelInfos
    ''' and txtSybeVelPreferences, further down. Each pair holds two independent values.
    ''' </summary>
    Friend Shared ReadOnly Property tipSybeVelInfos() As String
        Get
            Return ResourceManager.GetString("tipSybeVelInfos", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property tipSybeVelPreferences() As String
        Get
            Return ResourceManager.GetString("tipSybeVelPreferences", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' Besides the two SybeVel entries, tip entries exist only for ACTReplace, AutoData,
    ''' AutoNum, SchnellSuche and UmkreisSuche.
    ''' </summary>
    Friend Shared ReadOnly Property tipACTReplace() As String
        Get
            Return ResourceManager.GetString("tipACTReplace", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property tipAutoData() As String
        Get
            Return ResourceManager.GetString("tipAutoData", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property tipAutoNum() As String
        Get
            Return ResourceManager.GetString("tipAutoNum", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property tipSchnellSuche() As String
        Get
            Return ResourceManager.GetString("tipSchnellSuche", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property tipUmkreisSuche() As String
        Get
            Return ResourceManager.GetString("tipUmkreisSuche", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' The four txtACT getters read separate keys for application and database culture and version.
    ''' They return text only and do not query any culture or version themselves.
    ''' </summary>
    Friend Shared ReadOnly Property txtACTApplicationCulture() As String
        Get
            Return ResourceManager.GetString("txtACTApplicationCulture", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtACTApplicationVersion() As String
        Get
            Return ResourceManager.GetString("txtACTApplicationVersion", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtACTDatabaseCulture() As String
        Get
            Return ResourceManager.GetString("txtACTDatabaseCulture", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtACTDatabaseVersion() As String
        Get
            Return ResourceManager.GetString("txtACTDatabaseVersion", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtSybeVelAttentions() As String
        Get
            Return ResourceManager.GetString("txtSybeVelAttentions", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtSybeVelInfos() As String
        Get
            Return ResourceManager.GetString("txtSybeVelInfos", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtSybeVelPreferences() As String
        Get
            Return ResourceManager.GetString("txtSybeVelPreferences", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' There is one URL text entry per record kind (Company, Contact, Group, Opportunity), matching
    ''' the four mnuLookup keys.
    ''' </summary>
    Friend Shared ReadOnly Property txtACTRemoteURLCurrentCompany() As String
        Get
            Return ResourceManager.GetString("txtACTRemoteURLCurrentCompany", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtACTRemoteURLCurrentContact() As String
        Get
            Return ResourceManager.GetString("txtACTRemoteURLCurrentContact", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtACTRemoteURLCurrentGroup() As String
        Get
            Return ResourceManager.GetString("txtACTRemoteURLCurrentGroup", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtACTRemoteURLCurrentOpportunity() As String
        Get
            Return ResourceManager.GetString("txtACTRemoteURLCurrentOpportunity",
                                                resourceCulture
            )
        End Get
    End Property

    Friend Shared ReadOnly Property txtAssignedWith() As String
        Get
            Return ResourceManager.GetString("txtAssignedWith", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtCompanyLicense() As String
        Get
            Return ResourceManager.GetString("txtCompanyLicense", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' txtCopyRightAlRightsReserved keeps this spelling on both sides of the lookup.
    ''' </summary>
    Friend Shared ReadOnly Property txtCopyRightAlRightsReserved() As String
        Get
            Return ResourceManager.GetString("txtCopyRightAlRightsReserved", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' The three txtDefaultPlugin getters read the name, the display name and the description as
    ''' separate entries.
    ''' </summary>
    Friend Shared ReadOnly Property txtDefaultPluginDescription() As String
        Get
            Return ResourceManager.GetString("txtDefaultPluginDescription", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtDefaultPluginDisplayName() As String
        Get
            Return ResourceManager.GetString("txtDefaultPluginDisplayName", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtDefaultPluginName() As String
        Get
            Return ResourceManager.GetString("txtDefaultPluginName", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtDemoAttentions() As String
        Get
            Return ResourceManager.GetString("txtDemoAttentions", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtInfoAboutCompanyAndProduct() As String
        Get
            Return ResourceManager.GetString("txtInfoAboutCompanyAndProduct", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtLicenseNumber() As String
        Get
            Return ResourceManager.GetString("txtLicenseNumber", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtLicenseProduct() As String
        Get
            Return ResourceManager.GetString("txtLicenseProduct", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtLicenseType() As String
        Get
            Return ResourceManager.GetString("txtLicenseType", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtLicenseValidUntil() As String
        Get
            Return ResourceManager.GetString("txtLicenseValidUntil", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtLoadedAssembly() As String
        Get
            Return ResourceManager.GetString("txtLoadedAssembly", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtLoadingOldXPrefs() As String
        Get
            Return ResourceManager.GetString("txtLoadingOldXPrefs", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' The key is wrapped onto its own line with the culture, but it is still the exact property
    ''' name.
    ''' </summary>
    Friend Shared ReadOnly Property txtNoDalraRelRegistration() As String
        Get
            Return ResourceManager.GetString("txtNoDalraRelRegistration",
                                                resourceCulture
            )
        End Get
    End Property

    Friend Shared ReadOnly Property txtNotLoaded() As String
        Get
            Return ResourceManager.GetString("txtNotLoaded", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtNotRegistered() As String
        Get
            Return ResourceManager.GetString("txtNotRegistered", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtOK() As String
        Get
            Return ResourceManager.GetString("txtOK", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtPleaseVisitOurWebSite() As String
        Get
            Return ResourceManager.GetString("txtPleaseVisitOurWebSite", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtProductSettings() As String
        Get
            Return ResourceManager.GetString("txtProductSettings", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtProgramGUID() As String
        Get
            Return ResourceManager.GetString("txtProgramGUID", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtProgramPath() As String
        Get
            Return ResourceManager.GetString("txtProgramPath", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtReferencedAssembly() As String
        Get
            Return ResourceManager.GetString("txtReferencedAssembly", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtRegistrationCode() As String
        Get
            Return ResourceManager.GetString("txtRegistrationCode", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' txtRemainingDays and txtRemainingStarts return stored text only. Any count shown with them
    ''' has to be combined by the caller.
    ''' </summary>
    Friend Shared ReadOnly Property txtRemainingDays() As String
        Get
            Return ResourceManager.GetString("txtRemainingDays", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtRemainingStarts() As String
        Get
            Return ResourceManager.GetString("txtRemainingStarts", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtSelectPrefsFile() As String
        Get
            Return ResourceManager.GetString("txtSelectPrefsFile", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtSource() As String
        Get
            Return ResourceManager.GetString("txtSource", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtSystemNumber() As String
        Get
            Return ResourceManager.GetString("txtSystemNumber", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtTestVersion() As String
        Get
            Return ResourceManager.GetString("txtTestVersion", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtVersion() As String
        Get
            Return ResourceManager.GetString("txtVersion", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtWorkstationLicense() As String
        Get
            Return ResourceManager.GetString("txtWorkstationLicense", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtXMLFileFilter() As String
        Get
            Return ResourceManager.GetString("txtXMLFileFilter", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' Each of the three URN getters returns the stored string unchanged. Like every other entry, a
    ''' URN entry can differ per culture if a culture-specific resource file defines it.
    ''' </summary>
    Friend Shared ReadOnly Property URN_SybeVel() As String
        Get
            Return ResourceManager.GetString("URN_SybeVel", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property URN_SybeVel_Config() As String
        Get
            Return ResourceManager.GetString("URN_SybeVel_Config", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property URN_SybeVel_Info() As String
        Get
            Return ResourceManager.GetString("URN_SybeVel_Info", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' The XMLPrefFile and XMLPrefName getters read two distinct keys that differ only in their
    ''' middle word.
    ''' </summary>
    Friend Shared ReadOnly Property XMLPrefFileAutoDataTipTapCallContact() As String
        Get
            Return ResourceManager.GetString("XMLPrefFileAutoDataTipTapCallContact",
                                                resourceCulture
            )
        End Get
    End Property

    Friend Shared ReadOnly Property XMLPrefNameAutoDataTipTapCallContact() As String
        Get
            Return ResourceManager.GetString("XMLPrefNameAutoDataTipTapCallContact",
                                                resourceCulture
            )
        End Get
    End Property

    '''<summary>
    '''  Ruft die zwischengespeicherte ResourceManager-Instanz ab, die von dieser Klasse verwendet wird.
    '''</summary>
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)>
    Friend Shared ReadOnly Property ResourceManager() As System.Resources.ResourceManager
        Get
            ' ReferenceEquals tests the field against Nothing as a pure reference check, without
            ' calling any overloaded equality operator. The manager is created on the first entry
            ' read and reused from then on.
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                ' The manager is built from the fixed base name and the assembly that contains
                ' ResSybeVel. If that name and the embedded resource's name drift apart and no
                ' neutral resources can be found, lookups throw MissingManifestResourceException.
                Dim temp As System.Resources.ResourceManager =
                        New System.Resources.ResourceManager(
                            "DalraRel.SybeVel6.Plugin.ResSybeVel",
                    GetType(ResSybeVel).Assembly
                        )
                ' No lock is taken, so two threads making the first entry read at the same moment
                ' may each build a manager. Whichever assignment runs last is the one kept.
                resourceMan = temp
            End If
            ' Every later call returns this same instance, so all entry properties share one
            ' ResourceManager.
            Return resourceMan
        End Get
    End Property
    ''' <summary>
    ''' Nothing until the ResourceManager getter first runs. Only that getter reads or writes this
    ''' field, and the entry properties reach it through the getter.
    ''' </summary>
    Private Shared resourceMan As System.Resources.ResourceManager

    ''' <summary>
    ''' The Friend constructor allows instances only within this assembly. Every entry property and
    ''' both backing fields are Shared, so an instance holds no state and changes no results.
    ''' </summary>
    Friend Sub New()
        MyBase.New()
    End Sub

    '''<summary>
    '''  Überschreibt die CurrentUICulture-Eigenschaft des aktuellen Threads für alle
    '''  Ressourcenzuordnungen, die diese stark typisierte Ressourcenklasse verwenden.
    '''</summary>
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)>
    Friend Shared Property Culture() As System.Globalization.CultureInfo
        Get
            ' Returns Nothing until a value has been set, which means lookups follow each thread's
            ' CurrentUICulture.
            Return resourceCulture
        End Get
        Set(ByVal Value As System.Globalization.CultureInfo)
            ' resourceCulture is Shared, so a value set from one thread changes the lookups made
            ' from every thread. Setting Nothing restores the per-thread default.
            resourceCulture = Value
        End Set
    End Property
    ''' <summary>
    ''' Starts as Nothing and is passed unchanged as the culture argument to every GetString and
    ''' GetObject call in this class.
    ''' </summary>
    Private Shared resourceCulture As System.Globalization.CultureInfo
End Class
