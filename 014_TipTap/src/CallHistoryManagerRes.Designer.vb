'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
Friend Class CallHistoryManagerRes
    
    Private Shared resourceMan As Global.System.Resources.ResourceManager
    
    Private Shared resourceCulture As Global.System.Globalization.CultureInfo
    
    Friend Sub New()
    End Sub
    
    '''<summary>
    '''  Returns the cached ResourceManager instance used by this class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("TipTap.CallHistoryManagerRes", GetType(CallHistoryManagerRes).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property
    
    '''<summary>
    '''  Overrides the current thread's CurrentUICulture property for all
    '''  resource lookups using this strongly typed resource class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set(ByVal value As Global.System.Globalization.CultureInfo)
            resourceCulture = value
        End Set
    End Property
    
    Friend Shared ReadOnly Property BadEnumerationValueInField() As String
        Get
            Return ResourceManager.GetString("BadEnumerationValueInField", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property CantAppendTableToDatabase() As String
        Get
            Return ResourceManager.GetString("CantAppendTableToDatabase", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property CantCompactDatabase() As String
        Get
            Return ResourceManager.GetString("CantCompactDatabase", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property CantCreateCatalogObject() As String
        Get
            Return ResourceManager.GetString("CantCreateCatalogObject", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property CantCreateDatabase() As String
        Get
            Return ResourceManager.GetString("CantCreateDatabase", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property CantCreateDatabaseConnection() As String
        Get
            Return ResourceManager.GetString("CantCreateDatabaseConnection", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property CantCreateDatabaseFolder() As String
        Get
            Return ResourceManager.GetString("CantCreateDatabaseFolder", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property CantCreateJetEngineObject() As String
        Get
            Return ResourceManager.GetString("CantCreateJetEngineObject", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property CantDeleteCallItemInTheHistoryDatabase() As String
        Get
            Return ResourceManager.GetString("CantDeleteCallItemInTheHistoryDatabase", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property CantDeleteCallItemInTheHistoryListView() As String
        Get
            Return ResourceManager.GetString("CantDeleteCallItemInTheHistoryListView", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property CantDeleteFile() As String
        Get
            Return ResourceManager.GetString("CantDeleteFile", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property CantExecuteSQLQueryOnDatabase() As String
        Get
            Return ResourceManager.GetString("CantExecuteSQLQueryOnDatabase", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property CantFindFieldAndTypeInTable() As String
        Get
            Return ResourceManager.GetString("CantFindFieldAndTypeInTable", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property CantFindTable() As String
        Get
            Return ResourceManager.GetString("CantFindTable", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property CantInsertDataIntoTable() As String
        Get
            Return ResourceManager.GetString("CantInsertDataIntoTable", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property CantLoadHistoryList() As String
        Get
            Return ResourceManager.GetString("CantLoadHistoryList", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property CantRenameFile() As String
        Get
            Return ResourceManager.GetString("CantRenameFile", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property CantSaveCallInHistoryDatabase() As String
        Get
            Return ResourceManager.GetString("CantSaveCallInHistoryDatabase", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property CantUpdateCallInHistoryDatabase() As String
        Get
            Return ResourceManager.GetString("CantUpdateCallInHistoryDatabase", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property FieldNotInSQLQuery() As String
        Get
            Return ResourceManager.GetString("FieldNotInSQLQuery", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property DalraRelAreaCode() As String
        Get
            Return ResourceManager.GetString("DalraRelAreaCode", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property DalraRelCity() As String
        Get
            Return ResourceManager.GetString("DalraRelCity", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property DalraRelCountry() As String
        Get
            Return ResourceManager.GetString("DalraRelCountry", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property DalraRelCountryCode() As String
        Get
            Return ResourceManager.GetString("DalraRelCountryCode", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property DalraRelDescription() As String
        Get
            Return ResourceManager.GetString("DalraRelDescription", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property DalraRelName() As String
        Get
            Return ResourceManager.GetString("DalraRelName", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property DalraRelPhone() As String
        Get
            Return ResourceManager.GetString("DalraRelPhone", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property MobilProviderNames() As String
        Get
            Return ResourceManager.GetString("MobilProviderNames", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property NoDatabaseConnection() As String
        Get
            Return ResourceManager.GetString("NoDatabaseConnection", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ReadingCallHistoryItems() As String
        Get
            Return ResourceManager.GetString("ReadingCallHistoryItems", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RemovingOldCallHistoryItems() As String
        Get
            Return ResourceManager.GetString("RemovingOldCallHistoryItems", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ShouldProgramContinue() As String
        Get
            Return ResourceManager.GetString("ShouldProgramContinue", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property UpdateChangedCallHistoryItems() As String
        Get
            Return ResourceManager.GetString("UpdateChangedCallHistoryItems", resourceCulture)
        End Get
    End Property
End Class
