#Region " Option Statements "

Option Explicit On
Option Strict On

#End Region

#Region " Namespace "

#End Region

#Region " Resource "

''' <summary>
''' StronglyTypedResourceBuilder regenerates this class from the resource file, so hand edits here
''' would be lost on the next regeneration. DebuggerNonUserCode makes the debugger step over these
''' members.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute( _
    "System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"), _
    System.Diagnostics.DebuggerNonUserCodeAttribute()> _
Friend Class ResIECom

#Region " Instance Members "

    ''' <summary>
    ''' Cached manager shared by every property. It stays Nothing until ResourceManager is first
    ''' read, then the same instance is reused for the life of the AppDomain.
    ''' </summary>
    Private Shared resourceMan As System.Resources.ResourceManager

    ''' <summary>
    ''' Culture override passed to every GetString call. When it is Nothing, the ResourceManager
    ''' falls back to the thread's CurrentUICulture.
    ''' </summary>
    Private Shared resourceCulture As System.Globalization.CultureInfo

    ''' <summary>
    ''' All members are Shared, so an instance carries no state of its own.
    ''' </summary>
    Friend Sub New()
    End Sub

    ''' <summary>
    ''' Marked Advanced so IntelliSense hides it by default. Callers normally read the typed
    ''' properties below instead of calling GetString themselves.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend Shared ReadOnly Property ResourceManager() As System.Resources.ResourceManager
        Get
            ' The check takes no lock. Two threads racing here may each build a manager, and the
            ' last assignment wins. Both managers point at the same base name and assembly, so
            ' either one returns the same strings.
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                ' The base name must match the manifest resource name in the assembly. If it does
                ' not, construction still succeeds, but the first property read throws
                ' MissingManifestResourceException from GetString.
                Dim temp As System.Resources.ResourceManager = New System.Resources.ResourceManager("DalraRel.ACTRemote.IECom.ResIECom", GetType(ResIECom).Assembly)
                ' The manager is fully constructed in a local before being published to the shared
                ' field, so other readers never see a half-built value.
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend Shared Property Culture() As System.Globalization.CultureInfo
        Get
            ' Returns only the override that was set; it does not report the culture actually used
            ' when the override is Nothing.
            Return resourceCulture
        End Get
        Set(ByVal value As System.Globalization.CultureInfo)
            ' The field is shared, so setting it changes the culture for later reads on every
            ' thread, not just the caller's.
            resourceCulture = value
        End Set
    End Property

    ''' <summary>
    ''' Looks up the key that matches this property's name, first in the chosen culture and then
    ''' through its parent cultures to the neutral resources. The result is Nothing if no culture
    ''' holds the key, so renaming a property or a resource entry without the other leaves callers
    ''' with Nothing.
    ''' </summary>
    Friend Shared ReadOnly Property cmdGetKIRegistryValue() As String
        Get
            Return ResourceManager.GetString("cmdGetKIRegistryValue", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property cmdLookupCompanies() As String
        Get
            Return ResourceManager.GetString("cmdLookupCompanies", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property cmdLookupContacts() As String
        Get
            Return ResourceManager.GetString("cmdLookupContacts", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property cmdLookupGroups() As String
        Get
            Return ResourceManager.GetString("cmdLookupGroups", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property cmdLookupOpportunities() As String
        Get
            Return ResourceManager.GetString("cmdLookupOpportunities", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property cmdSetKIRegistryValue() As String
        Get
            Return ResourceManager.GetString("cmdSetKIRegistryValue", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property cmdShowCompany() As String
        Get
            Return ResourceManager.GetString("cmdShowCompany", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property cmdShowCompanyList() As String
        Get
            Return ResourceManager.GetString("cmdShowCompanyList", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property cmdShowContact() As String
        Get
            Return ResourceManager.GetString("cmdShowContact", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property cmdShowContactList() As String
        Get
            Return ResourceManager.GetString("cmdShowContactList", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property cmdShowGroup() As String
        Get
            Return ResourceManager.GetString("cmdShowGroup", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property cmdShowGroupList() As String
        Get
            Return ResourceManager.GetString("cmdShowGroupList", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property cmdShowOpportunity() As String
        Get
            Return ResourceManager.GetString("cmdShowOpportunity", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property cmdShowOpportunityList() As String
        Get
            Return ResourceManager.GetString("cmdShowOpportunityList", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' Lookups here use the ResourceManager's default case-sensitive matching. This key spells
    ''' "Url" while the next one spells "URL", and each must match its resource entry exactly.
    ''' </summary>
    Friend Shared ReadOnly Property constACTRemoteRegistryKeyRemoteHostUrlX() As String
        Get
            Return ResourceManager.GetString("constACTRemoteRegistryKeyRemoteHostUrlX", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property constACTRemoteRegistryValueRemoteHostURL() As String
        Get
            Return ResourceManager.GetString("constACTRemoteRegistryValueRemoteHostURL", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property constACTRemoteServerName() As String
        Get
            Return ResourceManager.GetString("constACTRemoteServerName", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' Error texts are resolved through resourceCulture like every other string, so they follow
    ''' whatever Culture the caller last set.
    ''' </summary>
    Friend Shared ReadOnly Property errBadLengthOfGUIDString() As String
        Get
            Return ResourceManager.GetString("errBadLengthOfGUIDString", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property errMissingFieldName() As String
        Get
            Return ResourceManager.GetString("errMissingFieldName", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property errNoGuidsInString() As String
        Get
            Return ResourceManager.GetString("errNoGuidsInString", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property errNoGUIDXinPositionY() As String
        Get
            Return ResourceManager.GetString("errNoGUIDXinPositionY", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' Each property calls GetString again on every read; nothing is cached per property, so a
    ''' change to Culture takes effect on the very next read.
    ''' </summary>
    Friend Shared ReadOnly Property errUnableToCreateTheACTRemoteObjectX() As String
        Get
            Return ResourceManager.GetString("errUnableToCreateTheACTRemoteObjectX", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property errUnableToFindCompany() As String
        Get
            Return ResourceManager.GetString("errUnableToFindCompany", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property errUnableToFindContact() As String
        Get
            Return ResourceManager.GetString("errUnableToFindContact", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property errUnableToFindFieldX() As String
        Get
            Return ResourceManager.GetString("errUnableToFindFieldX", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property errUnableToFindGroup() As String
        Get
            Return ResourceManager.GetString("errUnableToFindGroup", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property errUnableToFindOpportunity() As String
        Get
            Return ResourceManager.GetString("errUnableToFindOpportunity", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property errUnableToGetCriteriaColumnForFieldX() As String
        Get
            Return ResourceManager.GetString("errUnableToGetCriteriaColumnForFieldX", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' The getter only returns the stored text. Any formatting or joining with other values happens
    ''' in the caller, not here.
    ''' </summary>
    Friend Shared ReadOnly Property errUnableToGetTheURLForTheACTRemoteObject() As String
        Get
            Return ResourceManager.GetString("errUnableToGetTheURLForTheACTRemoteObject", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property errUnableToLookupCompanies() As String
        Get
            Return ResourceManager.GetString("errUnableToLookupCompanies", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property errUnableToLookupContacts() As String
        Get
            Return ResourceManager.GetString("errUnableToLookupContacts", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property errUnableToLookupGroups() As String
        Get
            Return ResourceManager.GetString("errUnableToLookupGroups", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property errUnableToLookupOpportunities() As String
        Get
            Return ResourceManager.GetString("errUnableToLookupOpportunities", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property errUnableToShowCompany() As String
        Get
            Return ResourceManager.GetString("errUnableToShowCompany", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property errUnableToShowContact() As String
        Get
            Return ResourceManager.GetString("errUnableToShowContact", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property errUnableToShowGroup() As String
        Get
            Return ResourceManager.GetString("errUnableToShowGroup", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property errUnableToShowOpportunity() As String
        Get
            Return ResourceManager.GetString("errUnableToShowOpportunity", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' An unknown key makes the getter return Nothing rather than throw, so callers that format or
    ''' concatenate this text get nothing in place of the message.
    ''' </summary>
    Friend Shared ReadOnly Property errUnknownCommandX() As String
        Get
            Return ResourceManager.GetString("errUnknownCommandX", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' This long key is passed to GetString unchanged. Shortening the property name would require
    ''' the same change to the resource entry.
    ''' </summary>
    Friend Shared ReadOnly Property msgPleaseValidateIfActDatabaseIsOpenAndACTRemoteIsActivated() As String
        Get
            Return ResourceManager.GetString("msgPleaseValidateIfActDatabaseIsOpenAndACTRemoteIsActivated", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property msgUsedURLIsX() As String
        Get
            Return ResourceManager.GetString("msgUsedURLIsX", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' This is the last generated accessor. A new string is added by creating a resource entry and
    ''' regenerating, which yields another property with this same shape.
    ''' </summary>
    Friend Shared ReadOnly Property txtSource() As String
        Get
            Return ResourceManager.GetString("txtSource", resourceCulture)
        End Get
    End Property

#End Region

End Class

#End Region
