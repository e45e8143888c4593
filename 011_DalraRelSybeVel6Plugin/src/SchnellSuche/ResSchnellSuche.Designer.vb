' Strongly typed access to the resources of SchnellSuche (DalraRel.SybeVel6.Plugin.ResSchnellSuche.resources).
Namespace SchnellSuche
    Friend Class ResSchnellSuche
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("DalraRel.SybeVel6.Plugin.ResSchnellSuche", GetType(ResSchnellSuche).Assembly)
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

        Friend Shared ReadOnly Property IconSchnellSuche() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("IconSchnellSuche", resourceCulture), System.Drawing.Icon)
            End Get
        End Property

        Friend Shared ReadOnly Property msgNoSearchText() As String
            Get
                Return ResourceManager.GetString("msgNoSearchText", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property msgNoFields() As String
            Get
                Return ResourceManager.GetString("msgNoFields", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
