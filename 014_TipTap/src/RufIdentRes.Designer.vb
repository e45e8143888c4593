Option Strict On
Option Explicit On


'''<summary>
'''  Eine stark typisierte Ressourcenklasse zum Suchen von lokalisierten Zeichenfolgen usw.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
Friend Class RufIdentRes
    
    Private Shared resourceMan As Global.System.Resources.ResourceManager
    
    Private Shared resourceCulture As Global.System.Globalization.CultureInfo
    
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Friend Sub New()
        MyBase.New
    End Sub
    
    '''<summary>
    '''  Gibt die zwischengespeicherte ResourceManager-Instanz zurück, die von dieser Klasse verwendet wird.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("TipTap.RufIdentRes", GetType(RufIdentRes).Assembly)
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
        Set
            resourceCulture = value
        End Set
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Error occured while calling the url of provider {0}. ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property errErrorWhileCallingUrlFromProviderX() As String
        Get
            Return ResourceManager.GetString("errErrorWhileCallingUrlFromProviderX", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die An error occured while searching number {0} with provider {1} ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property errErrorWhileSearchingNumberXWithProviderY() As String
        Get
            Return ResourceManager.GetString("errErrorWhileSearchingNumberXWithProviderY", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die An error occured while validating the memory of provider {0} ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property errErrorWhileValidatingResponseFromProviderX() As String
        Get
            Return ResourceManager.GetString("errErrorWhileValidatingResponseFromProviderX", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Searching {0} with a countrycode of {1} ... ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property txtSearchingXWithCountryCodeY() As String
        Get
            Return ResourceManager.GetString("txtSearchingXWithCountryCodeY", resourceCulture)
        End Get
    End Property
End Class
