Option Strict On
Option Explicit On


'''<summary>
'''  Eine stark typisierte Ressourcenklasse zum Suchen von lokalisierten Zeichenfolgen usw.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
Friend Class SpeechRes
    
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
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("TipTap.SpeechRes", GetType(SpeechRes).Assembly)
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
    '''  Sucht eine lokalisierte Zeichenfolge, die An error occured while sending the text {0} to the Speech Synthesizer ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property errAnErrorOccurredWhileSendingTextXToSpeechSynthesizer() As String
        Get
            Return ResourceManager.GetString("errAnErrorOccurredWhileSendingTextXToSpeechSynthesizer", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die No speech assembly was found for the version {0} of the .NET Framework. ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property errNoSpeechAssemblyForDotNetFrameworkVersionX() As String
        Get
            Return ResourceManager.GetString("errNoSpeechAssemblyForDotNetFrameworkVersionX", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die No text-to-speech support was found for the version {0} of the .NET Framework. ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property errNoSupportForDotNETFrameworkVersionX() As String
        Get
            Return ResourceManager.GetString("errNoSupportForDotNETFrameworkVersionX", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die An error occured while instantiating the class {0}. ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property errUnableToCreateTheObjectFromClassX() As String
        Get
            Return ResourceManager.GetString("errUnableToCreateTheObjectFromClassX", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die An error occured while searching the class {0}. ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property errUnableToGetKlassX() As String
        Get
            Return ResourceManager.GetString("errUnableToGetKlassX", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die An error occured while searching the method {0}. ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property errUnableToGetMethodX() As String
        Get
            Return ResourceManager.GetString("errUnableToGetMethodX", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die An error occured while searching the property {0}. ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property errUnableToGetPropertyX() As String
        Get
            Return ResourceManager.GetString("errUnableToGetPropertyX", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die An error occured while loading the speech assembly for version {0} of the .NET Framework. ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property errUnableToLoadSpeechAssemblyForDotNetFrameworkVersionX() As String
        Get
            Return ResourceManager.GetString("errUnableToLoadSpeechAssemblyForDotNetFrameworkVersionX", resourceCulture)
        End Get
    End Property
End Class
