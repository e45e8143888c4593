Option Strict On
Option Explicit On

Imports System


'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
Friend Class ResSybeVel
    
    Private Shared resourceMan As Global.System.Resources.ResourceManager
    
    Private Shared resourceCulture As Global.System.Globalization.CultureInfo
    
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
    Friend Sub New()
        MyBase.New
    End Sub
    
    '''<summary>
    '''  Returns the cached ResourceManager instance used by this class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("DalraRel.SybeVel5.Plugin.ResSybeVel", GetType(ResSybeVel).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property
    
    '''<summary>
    '''  Overrides the current thread's CurrentUICulture property for all
    '''  resource lookups using this strongly typed resource class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set
            resourceCulture = value
        End Set
    End Property
    
    Friend Shared ReadOnly Property _of_() As String
        Get
            Return ResourceManager.GetString("_of_", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Activity() As String
        Get
            Return ResourceManager.GetString("Activity", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property cmdRemoveText() As String
        Get
            Return ResourceManager.GetString("cmdRemoveText", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property cmdXmlSaveText() As String
        Get
            Return ResourceManager.GetString("cmdXmlSaveText", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Companies() As String
        Get
            Return ResourceManager.GetString("Companies", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Company() As String
        Get
            Return ResourceManager.GetString("Company", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property CompanyField() As String
        Get
            Return ResourceManager.GetString("CompanyField", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property CompanyFields() As String
        Get
            Return ResourceManager.GetString("CompanyFields", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property CompanyList() As String
        Get
            Return ResourceManager.GetString("CompanyList", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property CompanyView() As String
        Get
            Return ResourceManager.GetString("CompanyView", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Contact() As String
        Get
            Return ResourceManager.GetString("Contact", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ContactField() As String
        Get
            Return ResourceManager.GetString("ContactField", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ContactFields() As String
        Get
            Return ResourceManager.GetString("ContactFields", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ContactList() As String
        Get
            Return ResourceManager.GetString("ContactList", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Contacts() As String
        Get
            Return ResourceManager.GetString("Contacts", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ContactView() As String
        Get
            Return ResourceManager.GetString("ContactView", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property DemoTextACTReplace() As String
        Get
            Return ResourceManager.GetString("DemoTextACTReplace", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property DemoTextAutoNum() As String
        Get
            Return ResourceManager.GetString("DemoTextAutoNum", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property DemoTextTitel() As String
        Get
            Return ResourceManager.GetString("DemoTextTitel", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Group() As String
        Get
            Return ResourceManager.GetString("Group", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property GroupField() As String
        Get
            Return ResourceManager.GetString("GroupField", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property GroupFields() As String
        Get
            Return ResourceManager.GetString("GroupFields", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property GroupList() As String
        Get
            Return ResourceManager.GetString("GroupList", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Groups() As String
        Get
            Return ResourceManager.GetString("Groups", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property GroupView() As String
        Get
            Return ResourceManager.GetString("GroupView", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property History() As String
        Get
            Return ResourceManager.GetString("History", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property IconSybeVel() As System.Drawing.Icon
        Get
            Dim obj As Object = ResourceManager.GetObject("IconSybeVel", resourceCulture)
            Return CType(obj,System.Drawing.Icon)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ItemLoadDialogTitle() As String
        Get
            Return ResourceManager.GetString("ItemLoadDialogTitle", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ItemLoadGroupTitle() As String
        Get
            Return ResourceManager.GetString("ItemLoadGroupTitle", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ItemLoadTitle() As String
        Get
            Return ResourceManager.GetString("ItemLoadTitle", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ItemSaveDialogTitle() As String
        Get
            Return ResourceManager.GetString("ItemSaveDialogTitle", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ListeNichtGeladen() As String
        Get
            Return ResourceManager.GetString("ListeNichtGeladen", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Logo16_SybeVel() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Logo16_SybeVel", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Logo24_SybeVel() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Logo24_SybeVel", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Logo32_SybeVel() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Logo32_SybeVel", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Logo48_SybeVel() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Logo48_SybeVel", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Note() As String
        Get
            Return ResourceManager.GetString("Note", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Opportunities() As String
        Get
            Return ResourceManager.GetString("Opportunities", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Opportunity() As String
        Get
            Return ResourceManager.GetString("Opportunity", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property OpportunityField() As String
        Get
            Return ResourceManager.GetString("OpportunityField", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property OpportunityFields() As String
        Get
            Return ResourceManager.GetString("OpportunityFields", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property OpportunityList() As String
        Get
            Return ResourceManager.GetString("OpportunityList", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property OpportunityView() As String
        Get
            Return ResourceManager.GetString("OpportunityView", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property regionUnknown() As String
        Get
            Return ResourceManager.GetString("regionUnknown", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property removeItem() As String
        Get
            Return ResourceManager.GetString("removeItem", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property removeItems() As String
        Get
            Return ResourceManager.GetString("removeItems", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property URN_SybeVel() As String
        Get
            Return ResourceManager.GetString("URN_SybeVel", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property URN_SybeVel_Config() As String
        Get
            Return ResourceManager.GetString("URN_SybeVel_Config", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property URN_SybeVel_Info() As String
        Get
            Return ResourceManager.GetString("URN_SybeVel_Info", resourceCulture)
        End Get
    End Property
End Class
