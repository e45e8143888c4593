Namespace Patch
'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"), _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
Friend Class ResPatchManager

    Private Shared resourceMan As Global.System.Resources.ResourceManager

    Private Shared resourceCulture As Global.System.Globalization.CultureInfo

    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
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
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("DalraRel.SybeVel6.Plugin.ResPatchManager", GetType(ResPatchManager).Assembly)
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

    Friend Shared ReadOnly Property errWhileExecutingACTPlusPatchXWithEventY() As String
        Get
            Return ResourceManager.GetString("errWhileExecutingACTPlusPatchXWithEventY", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property errWhileExecutingControlPatchWithEvent() As String
        Get
            Return ResourceManager.GetString("errWhileExecutingControlPatchWithEvent", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property errWhileExecutingControlPatchXWithEventY() As String
        Get
            Return ResourceManager.GetString("errWhileExecutingControlPatchXWithEventY", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property errWhileExecutingCulturePatchWithEvent() As String
        Get
            Return ResourceManager.GetString("errWhileExecutingCulturePatchWithEvent", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property errWhileExecutingDBPatchWithEvent() As String
        Get
            Return ResourceManager.GetString("errWhileExecutingDBPatchWithEvent", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property errWhileExecutingPatchManagerFiredEvent() As String
        Get
            Return ResourceManager.GetString("errWhileExecutingPatchManagerFiredEvent", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property errWhileGettingControlWithHandleID() As String
        Get
            Return ResourceManager.GetString("errWhileGettingControlWithHandleID", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property errWhileInitPatchManager() As String
        Get
            Return ResourceManager.GetString("errWhileInitPatchManager", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property errWhileLoadingPatchConfiguration() As String
        Get
            Return ResourceManager.GetString("errWhileLoadingPatchConfiguration", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property errWhileStartingClickBotWithEvent() As String
        Get
            Return ResourceManager.GetString("errWhileStartingClickBotWithEvent", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property msgSavePatch() As String
        Get
            Return ResourceManager.GetString("msgSavePatch", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtACTPlusPatch() As String
        Get
            Return ResourceManager.GetString("txtACTPlusPatch", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtAutoDataPatch() As String
        Get
            Return ResourceManager.GetString("txtAutoDataPatch", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtClickBot() As String
        Get
            Return ResourceManager.GetString("txtClickBot", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtControlPatch() As String
        Get
            Return ResourceManager.GetString("txtControlPatch", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtCulturePatch() As String
        Get
            Return ResourceManager.GetString("txtCulturePatch", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtDBPatch() As String
        Get
            Return ResourceManager.GetString("txtDBPatch", resourceCulture)
        End Get
    End Property
End Class
End Namespace
