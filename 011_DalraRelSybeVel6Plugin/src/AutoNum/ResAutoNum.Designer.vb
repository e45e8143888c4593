' Strongly typed access to the resources of AutoNum (DalraRel.SybeVel6.Plugin.ResAutoNum.resources).
Namespace AutoNum
    Friend Class ResAutoNum
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("DalraRel.SybeVel6.Plugin.ResAutoNum", GetType(ResAutoNum).Assembly)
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

        Friend Shared ReadOnly Property IconAutoNum() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("IconAutoNum", resourceCulture), System.Drawing.Icon)
            End Get
        End Property

        Friend Shared ReadOnly Property msgNoCurrentRecord() As String
            Get
                Return ResourceManager.GetString("msgNoCurrentRecord", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property msgUnknownField() As String
            Get
                Return ResourceManager.GetString("msgUnknownField", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property msgValueTooLong() As String
            Get
                Return ResourceManager.GetString("msgValueTooLong", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property msgOverwriteValue() As String
            Get
                Return ResourceManager.GetString("msgOverwriteValue", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
