Option Strict On
Option Explicit On

Imports System

Namespace AutoData
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Class ResAutoData
        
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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("DalraRel.SybeVel6.Plugin.ResAutoData", GetType(ResAutoData).Assembly)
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
        
        Friend Shared ReadOnly Property constFileExtensionVBAutoDataMenu() As String
            Get
                Return ResourceManager.GetString("constFileExtensionVBAutoDataMenu", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property constListOfImports() As String
            Get
                Return ResourceManager.GetString("constListOfImports", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property constListOfRefAssemblies() As String
            Get
                Return ResourceManager.GetString("constListOfRefAssemblies", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property IconAutoData() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("IconAutoData", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend Shared ReadOnly Property msgErrorOccoured() As String
            Get
                Return ResourceManager.GetString("msgErrorOccoured", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property msgErrorWhileRunningVBCode() As String
            Get
                Return ResourceManager.GetString("msgErrorWhileRunningVBCode", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property msgMisingVBCode() As String
            Get
                Return ResourceManager.GetString("msgMisingVBCode", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property msgMissingAssembly() As String
            Get
                Return ResourceManager.GetString("msgMissingAssembly", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property msgMissingObjekt() As String
            Get
                Return ResourceManager.GetString("msgMissingObjekt", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property msgUnableToFindMethodXInTypeY() As String
            Get
                Return ResourceManager.GetString("msgUnableToFindMethodXInTypeY", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property msgUnableToFindTypeXInCompiledAssembly() As String
            Get
                Return ResourceManager.GetString("msgUnableToFindTypeXInCompiledAssembly", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property txtCompanyFields() As String
            Get
                Return ResourceManager.GetString("txtCompanyFields", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property txtContactFields() As String
            Get
                Return ResourceManager.GetString("txtContactFields", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property txtGroupFields() As String
            Get
                Return ResourceManager.GetString("txtGroupFields", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property txtOpportunityFields() As String
            Get
                Return ResourceManager.GetString("txtOpportunityFields", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property vbCommentPleaseEnterCodeHere() As String
            Get
                Return ResourceManager.GetString("vbCommentPleaseEnterCodeHere", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property vbMainClassName() As String
            Get
                Return ResourceManager.GetString("vbMainClassName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property vbMainMethodName() As String
            Get
                Return ResourceManager.GetString("vbMainMethodName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property vbMainMethodParameters() As String
            Get
                Return ResourceManager.GetString("vbMainMethodParameters", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property vbMainMethodReturnType() As String
            Get
                Return ResourceManager.GetString("vbMainMethodReturnType", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property vbPrefixCode() As String
            Get
                Return ResourceManager.GetString("vbPrefixCode", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property vbSuffixCode() As String
            Get
                Return ResourceManager.GetString("vbSuffixCode", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
