' The strongly typed class of AddInRes.resx (the add-in's strings), as the resource designer writes it.
<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
Friend Class AddInRes

    Private Shared resourceMan As Global.System.Resources.ResourceManager
    Private Shared resourceCulture As Global.System.Globalization.CultureInfo

    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                resourceMan = New Global.System.Resources.ResourceManager("SybeVel.Word.AddIn.AddInRes", GetType(AddInRes).Assembly)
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

    Friend Shared ReadOnly Property constActWordTemplateFileExtension() As String
        Get
            Return ResourceManager.GetString("constActWordTemplateFileExtension", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property constDocVariableACTNewTemplate() As String
        Get
            Return ResourceManager.GetString("constDocVariableACTNewTemplate", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property constDocVariableACTTemplate() As String
        Get
            Return ResourceManager.GetString("constDocVariableACTTemplate", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property constProdIdActWordAddIn23() As String
        Get
            Return ResourceManager.GetString("constProdIdActWordAddIn23", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property constProductName() As String
        Get
            Return ResourceManager.GetString("constProductName", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property errAnErrorOccurredWhileCreatingTheWordAdapterObject() As String
        Get
            Return ResourceManager.GetString("errAnErrorOccurredWhileCreatingTheWordAdapterObject", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property errAnErrorOccurredWhileGettingTheMethodXFromTheWordAdapteObject() As String
        Get
            Return ResourceManager.GetString("errAnErrorOccurredWhileGettingTheMethodXFromTheWordAdapteObject", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property errAnErrorOccurredWhileInvokingTheMethodXFromTheWordAdapterObject() As String
        Get
            Return ResourceManager.GetString("errAnErrorOccurredWhileInvokingTheMethodXFromTheWordAdapterObject", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property errAnErrorOccurredWhileUnwrappingTheWordAdapterObject() As String
        Get
            Return ResourceManager.GetString("errAnErrorOccurredWhileUnwrappingTheWordAdapterObject", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property errMissingActiveDocument() As String
        Get
            Return ResourceManager.GetString("errMissingActiveDocument", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property errMissingApplicationObject() As String
        Get
            Return ResourceManager.GetString("errMissingApplicationObject", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property errMissingRemotingObject() As String
        Get
            Return ResourceManager.GetString("errMissingRemotingObject", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property errMissingWordApplicationObject() As String
        Get
            Return ResourceManager.GetString("errMissingWordApplicationObject", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property errNoDocumnetID() As String
        Get
            Return ResourceManager.GetString("errNoDocumnetID", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property errUnableToFindCommandBarButtonWithIDX() As String
        Get
            Return ResourceManager.GetString("errUnableToFindCommandBarButtonWithIDX", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property errUnableToFindMethodXFromTheWordAdapterObject() As String
        Get
            Return ResourceManager.GetString("errUnableToFindMethodXFromTheWordAdapterObject", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property errUnableToFindTheLetterAndEmailTemplateFolderX() As String
        Get
            Return ResourceManager.GetString("errUnableToFindTheLetterAndEmailTemplateFolderX", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property errUnableToGetWordAdapterObjectHandler() As String
        Get
            Return ResourceManager.GetString("errUnableToGetWordAdapterObjectHandler", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property errWhileCreatingRemotingObjectX() As String
        Get
            Return ResourceManager.GetString("errWhileCreatingRemotingObjectX", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property errWhileExecutingRemotingMethodX() As String
        Get
            Return ResourceManager.GetString("errWhileExecutingRemotingMethodX", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property errWhileGettingDocumentID() As String
        Get
            Return ResourceManager.GetString("errWhileGettingDocumentID", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property txtDocumentVariables() As String
        Get
            Return ResourceManager.GetString("txtDocumentVariables", resourceCulture)
        End Get
    End Property

End Class
