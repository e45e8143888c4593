' Strongly typed access to the resources of the AutoData patches (DalraRel.SybeVel6.Plugin.ResAutoDataPatch.resources).
Namespace Patch
    Friend Class ResAutoDataPatch
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("DalraRel.SybeVel6.Plugin.ResAutoDataPatch", GetType(ResAutoDataPatch).Assembly)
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

        Friend Shared ReadOnly Property msgAreYouSureToDeleteTheAutoDataPatch() As String
            Get
                Return ResourceManager.GetString("msgAreYouSureToDeleteTheAutoDataPatch", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property msgUnableToLoadX() As String
            Get
                Return ResourceManager.GetString("msgUnableToLoadX", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
