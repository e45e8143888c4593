' Strongly typed access to the resources of the icon library for AutoData menu items (DalraRel.SybeVel6.Plugin.ResIcons.resources).
Namespace Icons
    Friend Class ResIcons
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("DalraRel.SybeVel6.Plugin.ResIcons", GetType(ResIcons).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend Shared ReadOnly Property defaultIcon() As String
            Get
                Return ResourceManager.GetString("defaultIcon", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property General_Default() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("General_Default", resourceCulture), System.Drawing.Icon)
            End Get
        End Property

        Friend Shared ReadOnly Property General_Script() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("General_Script", resourceCulture), System.Drawing.Icon)
            End Get
        End Property

        Friend Shared ReadOnly Property Communication_Phone() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("Communication_Phone", resourceCulture), System.Drawing.Icon)
            End Get
        End Property
    End Class
End Namespace
