' Strongly typed access to the resources of the preference managers (DalraRel.SybeVel6.Plugin.ResPreferences.resources).
Friend Class ResPreferences
    Private Shared resourceMan As Global.System.Resources.ResourceManager
    Private Shared resourceCulture As Global.System.Globalization.CultureInfo

    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                resourceMan = New Global.System.Resources.ResourceManager("DalraRel.SybeVel6.Plugin.ResPreferences", GetType(ResPreferences).Assembly)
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

    Friend Shared ReadOnly Property PropertyNotReadable() As String
        Get
            Return ResourceManager.GetString("PropertyNotReadable", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property PropertyNotWritable() As String
        Get
            Return ResourceManager.GetString("PropertyNotWritable", resourceCulture)
        End Get
    End Property
End Class
