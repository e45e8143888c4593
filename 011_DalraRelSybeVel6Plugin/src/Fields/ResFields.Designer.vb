' Strongly typed access to the resources of the field access (DalraRel.SybeVel6.Plugin.ResFields.resources).
Namespace Fields
    Friend Class ResFields
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("DalraRel.SybeVel6.Plugin.ResFields", GetType(ResFields).Assembly)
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

        Friend Shared ReadOnly Property UnableToGetFieldValueBecauseEntitytIsNothing() As String
            Get
                Return ResourceManager.GetString("UnableToGetFieldValueBecauseEntitytIsNothing", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UnableToGetFieldValueBecauseFieldtIsNothing() As String
            Get
                Return ResourceManager.GetString("UnableToGetFieldValueBecauseFieldtIsNothing", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UnableToSetFieldValueBecauseEntitytIsNothing() As String
            Get
                Return ResourceManager.GetString("UnableToSetFieldValueBecauseEntitytIsNothing", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UnableToSetFieldValueBecauseFieldIsNothing() As String
            Get
                Return ResourceManager.GetString("UnableToSetFieldValueBecauseFieldIsNothing", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FieldNotFoundRealName() As String
            Get
                Return ResourceManager.GetString("FieldNotFoundRealName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FieldNotFoundDisplayName() As String
            Get
                Return ResourceManager.GetString("FieldNotFoundDisplayName", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
