Option Strict On
Option Explicit On



<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")>  _
Friend Class VBNetEngineResource
    
    Private Shared resourceMan As Global.System.Resources.ResourceManager
    
    Private Shared resourceCulture As Global.System.Globalization.CultureInfo
    
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
    Friend Sub New()
        MyBase.New
    End Sub
    
    '''<summary>
    '''  Gibt die zwischengespeicherte ResourceManager-Instanz zurück, die von dieser Klasse verwendet wird.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("DalraRel.NetScript.VBNetEngineResource", GetType(VBNetEngineResource).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property
    
    '''<summary>
    '''  Überschreibt die CurrentUICulture-Eigenschaft des aktuellen Threads für alle
    '''  Ressourcenzuordnungen, die diese stark typisierte Ressourcenklasse verwenden.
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
    
    Friend Shared ReadOnly Property errCantAddAssemblyRefToCompilerPar() As String
        Get
            Return ResourceManager.GetString("errCantAddAssemblyRefToCompilerPar", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property errCantCreateCompilerParameter() As String
        Get
            Return ResourceManager.GetString("errCantCreateCompilerParameter", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property errCantCreateVBCodeProvider() As String
        Get
            Return ResourceManager.GetString("errCantCreateVBCodeProvider", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property errCantFindMethodInClass() As String
        Get
            Return ResourceManager.GetString("errCantFindMethodInClass", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property errCantFindTypeInCompiledAsembly() As String
        Get
            Return ResourceManager.GetString("errCantFindTypeInCompiledAsembly", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property errCompilerErrorOccured() As String
        Get
            Return ResourceManager.GetString("errCompilerErrorOccured", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property errErrorOccuredWhileRunningVBNetCode() As String
        Get
            Return ResourceManager.GetString("errErrorOccuredWhileRunningVBNetCode", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property txtError() As String
        Get
            Return ResourceManager.GetString("txtError", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property txtErrorCount() As String
        Get
            Return ResourceManager.GetString("txtErrorCount", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property txtRow() As String
        Get
            Return ResourceManager.GetString("txtRow", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property txtRowColumn() As String
        Get
            Return ResourceManager.GetString("txtRowColumn", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property txtWarning() As String
        Get
            Return ResourceManager.GetString("txtWarning", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property txtWarningCount() As String
        Get
            Return ResourceManager.GetString("txtWarningCount", resourceCulture)
        End Get
    End Property
End Class
