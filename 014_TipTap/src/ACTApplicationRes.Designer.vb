'''<summary>
'''  A strongly typed resource class for the texts of ACTApplication (ACTApplicationRes.resx).
'''</summary>
<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
Friend Class ACTApplicationRes

    Private Shared resourceMan As Global.System.Resources.ResourceManager

    Private Shared resourceCulture As Global.System.Globalization.CultureInfo

    Friend Sub New()
    End Sub

    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                resourceMan = New Global.System.Resources.ResourceManager("TipTap.ACTApplicationRes", GetType(ACTApplicationRes).Assembly)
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

    Friend Shared ReadOnly Property CantFindFieldX() As String
        Get
            Return ResourceManager.GetString("CantFindFieldX", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property CantRecognizeADateInX() As String
        Get
            Return ResourceManager.GetString("CantRecognizeADateInX", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrorUnableToConvertXToGUID() As String
        Get
            Return ResourceManager.GetString("ErrorUnableToConvertXToGUID", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrorUnableToCreateTheACTRemoteObjectX() As String
        Get
            Return ResourceManager.GetString("ErrorUnableToCreateTheACTRemoteObjectX", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrorUnableToGetTheURLForTheACTRemoteObject() As String
        Get
            Return ResourceManager.GetString("ErrorUnableToGetTheURLForTheACTRemoteObject", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrorWhileCreatingCompanyList() As String
        Get
            Return ResourceManager.GetString("ErrorWhileCreatingCompanyList", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrorWhileCreatingContactHistory() As String
        Get
            Return ResourceManager.GetString("ErrorWhileCreatingContactHistory", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrorWhileCreatingContactList() As String
        Get
            Return ResourceManager.GetString("ErrorWhileCreatingContactList", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrorWhileCreatingGroupList() As String
        Get
            Return ResourceManager.GetString("ErrorWhileCreatingGroupList", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrorWhileGettingCurrentGuid() As String
        Get
            Return ResourceManager.GetString("ErrorWhileGettingCurrentGuid", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrorWhileGettingLastEditDate() As String
        Get
            Return ResourceManager.GetString("ErrorWhileGettingLastEditDate", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgPleaseValidateIfActDatabaseIsOpenAndACTRemoteIsActivated() As String
        Get
            Return ResourceManager.GetString("MsgPleaseValidateIfActDatabaseIsOpenAndACTRemoteIsActivated", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgUsedURLIsX() As String
        Get
            Return ResourceManager.GetString("MsgUsedURLIsX", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property NoACTDatabaseOpen() As String
        Get
            Return ResourceManager.GetString("NoACTDatabaseOpen", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property PleaseChangeToCompanyListView() As String
        Get
            Return ResourceManager.GetString("PleaseChangeToCompanyListView", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property PleaseChangeToGroupListView() As String
        Get
            Return ResourceManager.GetString("PleaseChangeToGroupListView", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property PleaseTryToSaveTheCurrentRecord() As String
        Get
            Return ResourceManager.GetString("PleaseTryToSaveTheCurrentRecord", resourceCulture)
        End Get
    End Property

End Class
