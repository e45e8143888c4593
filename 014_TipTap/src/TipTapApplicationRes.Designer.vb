Option Strict On
Option Explicit On


'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
Friend Class TipTapApplicationRes
    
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
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("TipTap.TipTapApplicationRes", GetType(TipTapApplicationRes).Assembly)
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
    
    Friend Shared ReadOnly Property ErrorWhileDeletingCallHistoryFile() As String
        Get
            Return ResourceManager.GetString("ErrorWhileDeletingCallHistoryFile", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ErrorWhileExecutingTipTap() As String
        Get
            Return ResourceManager.GetString("ErrorWhileExecutingTipTap", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ErrorWhileGettingOldTipTap2ConfigFile() As String
        Get
            Return ResourceManager.GetString("ErrorWhileGettingOldTipTap2ConfigFile", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ErrorWhileLoadingSurface() As String
        Get
            Return ResourceManager.GetString("ErrorWhileLoadingSurface", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property MsgTipTapMustBeReStartet() As String
        Get
            Return ResourceManager.GetString("MsgTipTapMustBeReStartet", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property MsgTryToRecreateDatabase() As String
        Get
            Return ResourceManager.GetString("MsgTryToRecreateDatabase", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property MsgYouMayHaveToValidateTheTipTapPreferences() As String
        Get
            Return ResourceManager.GetString("MsgYouMayHaveToValidateTheTipTapPreferences", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property TxtExecutingGarbageCollection() As String
        Get
            Return ResourceManager.GetString("TxtExecutingGarbageCollection", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property TxtLoadingCallHistory() As String
        Get
            Return ResourceManager.GetString("TxtLoadingCallHistory", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property TxtLoadingConfiguration() As String
        Get
            Return ResourceManager.GetString("TxtLoadingConfiguration", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property TxtLoadingSearchCache() As String
        Get
            Return ResourceManager.GetString("TxtLoadingSearchCache", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property TxtLoadingSurface() As String
        Get
            Return ResourceManager.GetString("TxtLoadingSurface", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property TxtSaveConfiguration() As String
        Get
            Return ResourceManager.GetString("TxtSaveConfiguration", resourceCulture)
        End Get
    End Property
End Class
