Option Strict Off
Option Explicit On

Imports System


Namespace BrowserTab
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"),  _
     System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Class ResBrowserTab
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Friend Sub New()
            MyBase.New
        End Sub
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("DalraRel.SybeVel6.Plugin.ResBrowserTab", GetType(ResBrowserTab).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        Public Shared ReadOnly Property constKundenInfoProtocolName() As String
            Get
                Return ResourceManager.GetString("constKundenInfoProtocolName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property constPrevPathBrowserTabCompany() As String
            Get
                Return ResourceManager.GetString("constPrevPathBrowserTabCompany", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property constPrevPathBrowserTabContact() As String
            Get
                Return ResourceManager.GetString("constPrevPathBrowserTabContact", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property constPrevPathBrowserTabGroup() As String
            Get
                Return ResourceManager.GetString("constPrevPathBrowserTabGroup", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property constPrevPathBrowserTabOpportunity() As String
            Get
                Return ResourceManager.GetString("constPrevPathBrowserTabOpportunity", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property constURLAboutBlank() As String
            Get
                Return ResourceManager.GetString("constURLAboutBlank", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property errAnErrorOccurredWhileCreatingAnInstanceOfTheBrowserTabItemClass() As String
            Get
                Return ResourceManager.GetString("errAnErrorOccurredWhileCreatingAnInstanceOfTheBrowserTabItemClass", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property errAnErrorOccurredWhileEncodingToUTF8() As String
            Get
                Return ResourceManager.GetString("errAnErrorOccurredWhileEncodingToUTF8", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property errAnErrorOccurredWhileExecutingKIBrowser() As String
            Get
                Return ResourceManager.GetString("errAnErrorOccurredWhileExecutingKIBrowser", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property errAnErrorOccurredWhileGettingFieldValueFromEntity() As String
            Get
                Return ResourceManager.GetString("errAnErrorOccurredWhileGettingFieldValueFromEntity", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property errAnErrorOccurredWhileInitializeBrowserTabXIEComObject() As String
            Get
                Return ResourceManager.GetString("errAnErrorOccurredWhileInitializeBrowserTabXIEComObject", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property errAnErrorOccurredWhileLoadingPreferences() As String
            Get
                Return ResourceManager.GetString("errAnErrorOccurredWhileLoadingPreferences", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property errAnErrorOccurredWhileParsingURL() As String
            Get
                Return ResourceManager.GetString("errAnErrorOccurredWhileParsingURL", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property errAnErrorOccurredWhileRemovingBrowserTabX() As String
            Get
                Return ResourceManager.GetString("errAnErrorOccurredWhileRemovingBrowserTabX", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property errAnErrorOccurredWhileVisibilityChanged() As String
            Get
                Return ResourceManager.GetString("errAnErrorOccurredWhileVisibilityChanged", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property errInThisBrowserTab() As String
            Get
                Return ResourceManager.GetString("errInThisBrowserTab", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property errNoEntityIdAndMissingACTFrameworkObject() As String
            Get
                Return ResourceManager.GetString("errNoEntityIdAndMissingACTFrameworkObject", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property errPleaseCheckXConfigY() As String
            Get
                Return ResourceManager.GetString("errPleaseCheckXConfigY", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property errUnableToFindFileX() As String
            Get
                Return ResourceManager.GetString("errUnableToFindFileX", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property errUnknownDataDomainX() As String
            Get
                Return ResourceManager.GetString("errUnknownDataDomainX", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property errUnknownFieldX() As String
            Get
                Return ResourceManager.GetString("errUnknownFieldX", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property errUnknownProgramX() As String
            Get
                Return ResourceManager.GetString("errUnknownProgramX", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property errWhileNavigating() As String
            Get
                Return ResourceManager.GetString("errWhileNavigating", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property errWhileRefreshing() As String
            Get
                Return ResourceManager.GetString("errWhileRefreshing", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type Drawing.Bitmap.
        '''</summary>
        Public Shared ReadOnly Property IconStop() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("IconStop", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type Drawing.Bitmap.
        '''</summary>
        Public Shared ReadOnly Property Left() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Left", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type Drawing.Bitmap.
        '''</summary>
        Public Shared ReadOnly Property MaxView() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("MaxView", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Public Shared ReadOnly Property msgBrowserTabXIsBusy() As String
            Get
                Return ResourceManager.GetString("msgBrowserTabXIsBusy", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type Drawing.Bitmap.
        '''</summary>
        Public Shared ReadOnly Property PrintPreview() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("PrintPreview", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type Drawing.Bitmap.
        '''</summary>
        Public Shared ReadOnly Property Refresh() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Refresh", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type Drawing.Bitmap.
        '''</summary>
        Public Shared ReadOnly Property Right() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Right", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type Drawing.Bitmap.
        '''</summary>
        Public Shared ReadOnly Property SplittView() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SplittView", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type Drawing.Bitmap.
        '''</summary>
        Public Shared ReadOnly Property TileView() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TileView", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Public Shared ReadOnly Property txtAddress() As String
            Get
                Return ResourceManager.GetString("txtAddress", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property txtBack() As String
            Get
                Return ResourceManager.GetString("txtBack", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property txtBrowserTabTitle() As String
            Get
                Return ResourceManager.GetString("txtBrowserTabTitle", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property txtBrowseURL() As String
            Get
                Return ResourceManager.GetString("txtBrowseURL", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property txtError() As String
            Get
                Return ResourceManager.GetString("txtError", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property txtForward() As String
            Get
                Return ResourceManager.GetString("txtForward", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property txtLoadingPage() As String
            Get
                Return ResourceManager.GetString("txtLoadingPage", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property txtPrintPreview() As String
            Get
                Return ResourceManager.GetString("txtPrintPreview", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property txtReady() As String
            Get
                Return ResourceManager.GetString("txtReady", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property txtRefreshBrowserTab() As String
            Get
                Return ResourceManager.GetString("txtRefreshBrowserTab", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property txtShow() As String
            Get
                Return ResourceManager.GetString("txtShow", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property txtStop() As String
            Get
                Return ResourceManager.GetString("txtStop", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property txtSwitchToTileViewInFileBrowserMode() As String
            Get
                Return ResourceManager.GetString("txtSwitchToTileViewInFileBrowserMode", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property txtTileView() As String
            Get
                Return ResourceManager.GetString("txtTileView", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property txtToggleBetweenNormalAndMaxView() As String
            Get
                Return ResourceManager.GetString("txtToggleBetweenNormalAndMaxView", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property txtView() As String
            Get
                Return ResourceManager.GetString("txtView", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
