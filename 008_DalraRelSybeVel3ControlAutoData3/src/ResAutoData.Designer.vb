Option Strict On
Option Explicit On

<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
Friend Class ResAutoData

    Private Shared resourceMan As Global.System.Resources.ResourceManager

    Private Shared resourceCulture As Global.System.Globalization.CultureInfo

    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
    Friend Sub New()
        MyBase.New
    End Sub

    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("DalraRel.SybeVel3.Control.AutoData3.ResAutoData", GetType(ResAutoData).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property

    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set
            resourceCulture = value
        End Set
    End Property

    Friend Shared ReadOnly Property EditSource() As String
        Get
            Return ResourceManager.GetString("EditSource", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LoadAutoData() As String
        Get
            Return ResourceManager.GetString("LoadAutoData", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property SaveAutoData() As String
        Get
            Return ResourceManager.GetString("SaveAutoData", resourceCulture)
        End Get
    End Property
    Friend Shared ReadOnly Property ListOfImports() As String
        Get
            Return ResourceManager.GetString("ListOfImports", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ListOfRefAssemblies() As String
        Get
            Return ResourceManager.GetString("ListOfRefAssemblies", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property msgCantFindSybeVelPlugin() As String
        Get
            Return ResourceManager.GetString("msgCantFindSybeVelPlugin", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property msgCantHandleCurrentView() As String
        Get
            Return ResourceManager.GetString("msgCantHandleCurrentView", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property msgDemoCancel() As String
        Get
            Return ResourceManager.GetString("msgDemoCancel", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property msgErrorOccoured() As String
        Get
            Return ResourceManager.GetString("msgErrorOccoured", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property msgErrorWhileCalculatingSource() As String
        Get
            Return ResourceManager.GetString("msgErrorWhileCalculatingSource", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property msgErrorWhileDisplayingResult() As String
        Get
            Return ResourceManager.GetString("msgErrorWhileDisplayingResult", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property msgErrorWhileEvaluatingSourceValue() As String
        Get
            Return ResourceManager.GetString("msgErrorWhileEvaluatingSourceValue", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property msgErrorWhileFillingACTFieldPlaceHolders() As String
        Get
            Return ResourceManager.GetString("msgErrorWhileFillingACTFieldPlaceHolders", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property msgErrorWhileGettingACTÓptimumPlugin() As String
        Get
            Return ResourceManager.GetString("msgErrorWhileGettingACTÓptimumPlugin", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property msgErrorWhileRegistration() As String
        Get
            Return ResourceManager.GetString("msgErrorWhileRegistration", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property msgErrorWhileSelectingPicklist() As String
        Get
            Return ResourceManager.GetString("msgErrorWhileSelectingPicklist", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property msgErrorWhileUsingPicklist() As String
        Get
            Return ResourceManager.GetString("msgErrorWhileUsingPicklist", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property msgErrorWhileWritingToClipboard() As String
        Get
            Return ResourceManager.GetString("msgErrorWhileWritingToClipboard", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property msgPleaseConfigurePicklistProperty() As String
        Get
            Return ResourceManager.GetString("msgPleaseConfigurePicklistProperty", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property msgPleaseConfigureSourceProperty() As String
        Get
            Return ResourceManager.GetString("msgPleaseConfigureSourceProperty", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property msgPleaseConfigureTargetFields() As String
        Get
            Return ResourceManager.GetString("msgPleaseConfigureTargetFields", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property msgPleaseSelectPicklistFor() As String
        Get
            Return ResourceManager.GetString("msgPleaseSelectPicklistFor", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property msgProcessWillBeCanceled() As String
        Get
            Return ResourceManager.GetString("msgProcessWillBeCanceled", resourceCulture)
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
