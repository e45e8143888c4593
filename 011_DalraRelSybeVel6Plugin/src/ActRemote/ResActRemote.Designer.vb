Namespace ActRemote

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Class ResActRemote

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Sub New()
            MyBase.New()
        End Sub

        '<summary>
        '  Returns the cached ResourceManager instance used by this class.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("DalraRel.SybeVel6.Plugin.ResActRemote", GetType(ResActRemote).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '<summary>
        '  Overrides the current thread's CurrentUICulture property for all
        '  resource lookups using this strongly typed resource class.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend Shared ReadOnly Property ActRemoteDisabled() As String
            Get
                Return ResourceManager.GetString("ActRemoteDisabled", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ActRemotePortRange() As String
            Get
                Return ResourceManager.GetString("ActRemotePortRange", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CantFindFile() As String
            Get
                Return ResourceManager.GetString("CantFindFile", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DefaultPluginDescription() As String
            Get
                Return ResourceManager.GetString("DefaultPluginDescription", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DefaultPluginDisplayName() As String
            Get
                Return ResourceManager.GetString("DefaultPluginDisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DefaultPluginName() As String
            Get
                Return ResourceManager.GetString("DefaultPluginName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ErrorWhileInitPrefManagerDB() As String
            Get
                Return ResourceManager.GetString("ErrorWhileInitPrefManagerDB", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ErrorWhileValidatingRegistryEntries() As String
            Get
                Return ResourceManager.GetString("ErrorWhileValidatingRegistryEntries", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property IconActRemote() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("IconActRemote", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend Shared ReadOnly Property KeineRemoteInitialisierung() As String
            Get
                Return ResourceManager.GetString("KeineRemoteInitialisierung", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RunACTAsAdmin() As String
            Get
                Return ResourceManager.GetString("RunACTAsAdmin", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
