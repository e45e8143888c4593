Namespace UmkreisSuche
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    Public Class ResUmkreisSuche
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Friend Sub New()
            MyBase.New
        End Sub
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("DalraRel.SybeVel6.Plugin.UmkreisSuche.ResUmkreisSuche", GetType(ResUmkreisSuche).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        Public Shared ReadOnly Property Logo16_UmkreisSuche() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Logo16_UmkreisSuche", resourceCulture)
                Return CType(obj,Global.System.Drawing.Bitmap)
            End Get
        End Property
        
        Public Shared ReadOnly Property Logo32_UmkreisSuche() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Logo32_UmkreisSuche", resourceCulture)
                Return CType(obj,Global.System.Drawing.Bitmap)
            End Get
        End Property
        
        Public Shared ReadOnly Property MsgFoundCompaniesInTheAreaOfZIPCode() As String
            Get
                Return ResourceManager.GetString("MsgFoundCompaniesInTheAreaOfZIPCode", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MsgFoundContactsInTheAreaOfZIPCode() As String
            Get
                Return ResourceManager.GetString("MsgFoundContactsInTheAreaOfZIPCode", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MsgFoundGroupsInTheAreaOfZIPCode() As String
            Get
                Return ResourceManager.GetString("MsgFoundGroupsInTheAreaOfZIPCode", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MsgFoundNoCompaniesInTheAreaOfZIPCode() As String
            Get
                Return ResourceManager.GetString("MsgFoundNoCompaniesInTheAreaOfZIPCode", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MsgFoundNoContacstInTheAreaOfZIPCode() As String
            Get
                Return ResourceManager.GetString("MsgFoundNoContacstInTheAreaOfZIPCode", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MsgFoundNoGroupsInTheAreaOfZIPCode() As String
            Get
                Return ResourceManager.GetString("MsgFoundNoGroupsInTheAreaOfZIPCode", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MsgFoundNoOpportunitiesInTheAreaOfZIPCode() As String
            Get
                Return ResourceManager.GetString("MsgFoundNoOpportunitiesInTheAreaOfZIPCode", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MsgFoundOpportunitiesInTheAreaOfZIPCode() As String
            Get
                Return ResourceManager.GetString("MsgFoundOpportunitiesInTheAreaOfZIPCode", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MsgRunThisUmkreisSucheInCompanyDetailView() As String
            Get
                Return ResourceManager.GetString("MsgRunThisUmkreisSucheInCompanyDetailView", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MsgRunThisUmkreisSucheInContactDetailView() As String
            Get
                Return ResourceManager.GetString("MsgRunThisUmkreisSucheInContactDetailView", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MsgRunThisUmkreisSucheInGroupDetailView() As String
            Get
                Return ResourceManager.GetString("MsgRunThisUmkreisSucheInGroupDetailView", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MsgRunThisUmkreisSucheInOpportunityDetailView() As String
            Get
                Return ResourceManager.GetString("MsgRunThisUmkreisSucheInOpportunityDetailView", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MsgUnknownViewPleaseCheckConfiguration() As String
            Get
                Return ResourceManager.GetString("MsgUnknownViewPleaseCheckConfiguration", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ErrCouldNotCreateMSGeoDatCountryList() As String
            Get
                Return ResourceManager.GetString("ErrCouldNotCreateMSGeoDatCountryList", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ErrCouldNotCreateStatusWindows() As String
            Get
                Return ResourceManager.GetString("ErrCouldNotCreateStatusWindows", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ErrCouldNotFindACTField() As String
            Get
                Return ResourceManager.GetString("ErrCouldNotFindACTField", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ErrCouldNotFindCountryCodeForCountryX() As String
            Get
                Return ResourceManager.GetString("ErrCouldNotFindCountryCodeForCountryX", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ErrCouldNotFindCountryNamesForCountryCodeX() As String
            Get
                Return ResourceManager.GetString("ErrCouldNotFindCountryNamesForCountryCodeX", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ErrCouldNotGetCurrentEntity() As String
            Get
                Return ResourceManager.GetString("ErrCouldNotGetCurrentEntity", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ErrPleaseSpecifyACountryFieldInXPreferences() As String
            Get
                Return ResourceManager.GetString("ErrPleaseSpecifyACountryFieldInXPreferences", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ErrPleaseSpecifyAZIPCodeFieldInXPreferences() As String
            Get
                Return ResourceManager.GetString("ErrPleaseSpecifyAZIPCodeFieldInXPreferences", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ErrWhileCalculatingAreaCoordinates() As String
            Get
                Return ResourceManager.GetString("ErrWhileCalculatingAreaCoordinates", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ErrWhileCreatingFilterCriteria() As String
            Get
                Return ResourceManager.GetString("ErrWhileCreatingFilterCriteria", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ErrWhileCreatingUmkreisSucheStatusWindow() As String
            Get
                Return ResourceManager.GetString("ErrWhileCreatingUmkreisSucheStatusWindow", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ErrWhileDisplayingCompanies() As String
            Get
                Return ResourceManager.GetString("ErrWhileDisplayingCompanies", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ErrWhileDisplayingContacts() As String
            Get
                Return ResourceManager.GetString("ErrWhileDisplayingContacts", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ErrWhileDisplayingGroups() As String
            Get
                Return ResourceManager.GetString("ErrWhileDisplayingGroups", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ErrWhileDisplayingOpportunities() As String
            Get
                Return ResourceManager.GetString("ErrWhileDisplayingOpportunities", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ErrWhileGettingGUIDSFromEntityList() As String
            Get
                Return ResourceManager.GetString("ErrWhileGettingGUIDSFromEntityList", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ErrWhileGettingZIPcodesUsingOnTheZIPCodeList() As String
            Get
                Return ResourceManager.GetString("ErrWhileGettingZIPcodesUsingOnTheZIPCodeList", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ErrWhileGettingZIPsInTheSearchArea() As String
            Get
                Return ResourceManager.GetString("ErrWhileGettingZIPsInTheSearchArea", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ErrWhileSearchingCompaniesWithZipCodeAndCountry() As String
            Get
                Return ResourceManager.GetString("ErrWhileSearchingCompaniesWithZipCodeAndCountry", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ErrWhileSearchingContactsWithZipCodeAndCountry() As String
            Get
                Return ResourceManager.GetString("ErrWhileSearchingContactsWithZipCodeAndCountry", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ErrWhileSearchingGroupsWithZipCodeAndCountry() As String
            Get
                Return ResourceManager.GetString("ErrWhileSearchingGroupsWithZipCodeAndCountry", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ErrWhileSearchingOpportunitiesWithZipCodeAndCountry() As String
            Get
                Return ResourceManager.GetString("ErrWhileSearchingOpportunitiesWithZipCodeAndCountry", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ErrWhileValidatingStartLocation() As String
            Get
                Return ResourceManager.GetString("ErrWhileValidatingStartLocation", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TxtFoundUntilNow() As String
            Get
                Return ResourceManager.GetString("TxtFoundUntilNow", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TxtInTheCountry() As String
            Get
                Return ResourceManager.GetString("TxtInTheCountry", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TxtValidatingZIPCode() As String
            Get
                Return ResourceManager.GetString("TxtValidatingZIPCode", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
