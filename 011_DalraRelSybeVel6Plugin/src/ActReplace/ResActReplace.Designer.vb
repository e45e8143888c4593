' Strongly typed access to the resources of ACTReplace (DalraRel.SybeVel6.Plugin.ResActReplace.resources).
Namespace ActReplace
    Friend Class ResActReplace
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("DalraRel.SybeVel6.Plugin.ResActReplace", GetType(ResActReplace).Assembly)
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

        Friend Shared ReadOnly Property DemoAbbruchActReplace() As String
            Get
                Return ResourceManager.GetString("DemoAbbruchActReplace", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property IconACTReplace() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("IconACTReplace", resourceCulture), System.Drawing.Icon)
            End Get
        End Property

        Friend Shared ReadOnly Property fehlerFeld() As String
            Get
                Return ResourceManager.GetString("fehlerFeld", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property fehlerPlatzhalter() As String
            Get
                Return ResourceManager.GetString("fehlerPlatzhalter", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property fehlerSeparator() As String
            Get
                Return ResourceManager.GetString("fehlerSeparator", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property fehlerSuchbegriff() As String
            Get
                Return ResourceManager.GetString("fehlerSuchbegriff", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property replaceCountText() As String
            Get
                Return ResourceManager.GetString("replaceCountText", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
