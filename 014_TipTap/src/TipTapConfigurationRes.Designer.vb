'''<summary>
'''  A strongly typed resource class for the texts of TipTapConfiguration (TipTapConfigurationRes.resx).
'''</summary>
<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
Friend Class TipTapConfigurationRes

    Private Shared resourceMan As Global.System.Resources.ResourceManager

    Private Shared resourceCulture As Global.System.Globalization.CultureInfo

    Friend Sub New()
    End Sub

    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                resourceMan = New Global.System.Resources.ResourceManager("TipTap.TipTapConfigurationRes", GetType(TipTapConfigurationRes).Assembly)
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

    Friend Shared ReadOnly Property CantFindLogFile() As String
        Get
            Return ResourceManager.GetString("CantFindLogFile", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property DataSourceAlreadyExist() As String
        Get
            Return ResourceManager.GetString("DataSourceAlreadyExist", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogFilesDeleted() As String
        Get
            Return ResourceManager.GetString("LogFilesDeleted", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txt4Weeks() As String
        Get
            Return ResourceManager.GetString("txt4Weeks", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txt7Days() As String
        Get
            Return ResourceManager.GetString("txt7Days", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtNoTAPIDriverFound() As String
        Get
            Return ResourceManager.GetString("txtNoTAPIDriverFound", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtOneDay() As String
        Get
            Return ResourceManager.GetString("txtOneDay", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtRemoveAll() As String
        Get
            Return ResourceManager.GetString("txtRemoveAll", resourceCulture)
        End Get
    End Property

End Class
