Option Strict On
Option Explicit On


'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
Friend Class ResBrowserTab

    Private Shared resourceMan As Global.System.Resources.ResourceManager

    Private Shared resourceCulture As Global.System.Globalization.CultureInfo

    Friend Sub New()
        MyBase.New()
    End Sub

    '''<summary>
    '''  Returns the cached ResourceManager instance used by this class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("DalraRel.BrowserTab.Web.Plugin.ResBrowserTab", GetType(ResBrowserTab).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property

    '''<summary>
    '''  Overrides the current thread's CurrentUICulture property for all
    '''  resource lookups using this strongly typed resource class.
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

    Friend Shared ReadOnly Property constBrowserTabURL() As String
        Get
            Return ResourceManager.GetString("constBrowserTabURL", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtPleaseRegisterXWithAValidLicenseOnTheWebServer() As String
        Get
            Return ResourceManager.GetString("txtPleaseRegisterXWithAValidLicenseOnTheWebServer", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtTaskTookLongerThanXSeconds() As String
        Get
            Return ResourceManager.GetString("txtTaskTookLongerThanXSeconds", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtTheTestPeriodOrLicenseOfXExpired() As String
        Get
            Return ResourceManager.GetString("txtTheTestPeriodOrLicenseOfXExpired", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property urlPageBrowserTab() As String
        Get
            Return ResourceManager.GetString("urlPageBrowserTab", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property urlPageErrorPage() As String
        Get
            Return ResourceManager.GetString("urlPageErrorPage", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property urlParameterBrowserTabID() As String
        Get
            Return ResourceManager.GetString("urlParameterBrowserTabID", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property urlParameterError() As String
        Get
            Return ResourceManager.GetString("urlParameterError", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property urlParameterTitle() As String
        Get
            Return ResourceManager.GetString("urlParameterTitle", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property urlPathBrowserTab() As String
        Get
            Return ResourceManager.GetString("urlPathBrowserTab", resourceCulture)
        End Get
    End Property
End Class
