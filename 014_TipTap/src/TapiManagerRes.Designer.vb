Option Strict On
Option Explicit On


'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
Friend Class TapiManagerRes
    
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
    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("TipTap.TapiManagerRes", GetType(TapiManagerRes).Assembly)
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
    Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set
            resourceCulture = value
        End Set
    End Property
    
    Friend Shared ReadOnly Property CantAcceptCall() As String
        Get
            Return ResourceManager.GetString("CantAcceptCall", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property CantAnswerCall() As String
        Get
            Return ResourceManager.GetString("CantAnswerCall", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property CantBlindTransferCall() As String
        Get
            Return ResourceManager.GetString("CantBlindTransferCall", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property CantCreateDatabaseConnection() As String
        Get
            Return ResourceManager.GetString("CantCreateDatabaseConnection", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property CantCreateDTMFSignal() As String
        Get
            Return ResourceManager.GetString("CantCreateDTMFSignal", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property CantDropCall() As String
        Get
            Return ResourceManager.GetString("CantDropCall", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property CantExcuteQueryInDatabase() As String
        Get
            Return ResourceManager.GetString("CantExcuteQueryInDatabase", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property CantFindAnyTapiDevice() As String
        Get
            Return ResourceManager.GetString("CantFindAnyTapiDevice", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property CantFindTapiDevice() As String
        Get
            Return ResourceManager.GetString("CantFindTapiDevice", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property CantGetTelephonyRegionSettings() As String
        Get
            Return ResourceManager.GetString("CantGetTelephonyRegionSettings", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property CantHoldCall() As String
        Get
            Return ResourceManager.GetString("CantHoldCall", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property CantInitializeTapiDevice() As String
        Get
            Return ResourceManager.GetString("CantInitializeTapiDevice", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property CantInitializeTapiInterface() As String
        Get
            Return ResourceManager.GetString("CantInitializeTapiInterface", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property CantMakeCall() As String
        Get
            Return ResourceManager.GetString("CantMakeCall", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property CantTransferCall() As String
        Get
            Return ResourceManager.GetString("CantTransferCall", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property CantUnHoldCall() As String
        Get
            Return ResourceManager.GetString("CantUnHoldCall", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ErrorUnableToCreateTapiManager() As String
        Get
            Return ResourceManager.GetString("ErrorUnableToCreateTapiManager", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ErrorWhileInitCountryList() As String
        Get
            Return ResourceManager.GetString("ErrorWhileInitCountryList", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property InitializeAreasList() As String
        Get
            Return ResourceManager.GetString("InitializeAreasList", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property InitializeCountryList() As String
        Get
            Return ResourceManager.GetString("InitializeCountryList", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property InitializeTapiManager() As String
        Get
            Return ResourceManager.GetString("InitializeTapiManager", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property NoRecordInDatabaseQuery() As String
        Get
            Return ResourceManager.GetString("NoRecordInDatabaseQuery", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property PleaseActivateTapiManager() As String
        Get
            Return ResourceManager.GetString("PleaseActivateTapiManager", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property PleaseCheckYourWindowsDialOptions() As String
        Get
            Return ResourceManager.GetString("PleaseCheckYourWindowsDialOptions", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property TAPIError() As String
        Get
            Return ResourceManager.GetString("TAPIError", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property TAPIErrorOccured() As String
        Get
            Return ResourceManager.GetString("TAPIErrorOccured", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property TAPIErrorWhileMakeCall() As String
        Get
            Return ResourceManager.GetString("TAPIErrorWhileMakeCall", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ToCreateTheTAPILogFileTheProgrammMustBeStartedAsAnAdministrator() As String
        Get
            Return ResourceManager.GetString("ToCreateTheTAPILogFileTheProgrammMustBeStartedAsAnAdministrator", resourceCulture)
        End Get
    End Property
End Class
