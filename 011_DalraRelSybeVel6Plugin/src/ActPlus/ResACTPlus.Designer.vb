Option Strict On
Option Explicit On

Imports System

Namespace ActPlus
    
    '''<summary>
    '''  Ein stark typisierte Ressourcenklasse zum Suchen von lokalisierten Zeichenfolgen usw.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Class ResACTPlus
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Friend Sub New()
            MyBase.New
        End Sub
        
        '''<summary>
        '''  Gibt die zwischengespeicherte ResourceManager-Instanz zurück, die von dieser Klasse verwendet wird.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("DalraRel.SybeVel6.Plugin.ResACTPlus", GetType(ResACTPlus).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Überschreibt die CurrentUICulture-Eigenschaft des aktuellen Threads für alle
        '''  Ressourcenzuordnungen, die diese stark typisierte Ressourcenklasse verwenden.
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
        
        Friend Shared ReadOnly Property cmdShowCompany() As String
            Get
                Return ResourceManager.GetString("cmdShowCompany", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property cmdShowContact() As String
            Get
                Return ResourceManager.GetString("cmdShowContact", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property cmdShowGroup() As String
            Get
                Return ResourceManager.GetString("cmdShowGroup", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property cmdShowOpportunity() As String
            Get
                Return ResourceManager.GetString("cmdShowOpportunity", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CopyCompanyLink() As String
            Get
                Return ResourceManager.GetString("CopyCompanyLink", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CopyContactLink() As String
            Get
                Return ResourceManager.GetString("CopyContactLink", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CopyGroupLink() As String
            Get
                Return ResourceManager.GetString("CopyGroupLink", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CopyOpportunityLink() As String
            Get
                Return ResourceManager.GetString("CopyOpportunityLink", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DemoHinweisActPlus() As String
            Get
                Return ResourceManager.GetString("DemoHinweisActPlus", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property errWhileExecutingACTPlusPatch() As String
            Get
                Return ResourceManager.GetString("errWhileExecutingACTPlusPatch", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property errWhileLoadingCompanyList() As String
            Get
                Return ResourceManager.GetString("errWhileLoadingCompanyList", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property errWhileLoadingGroupList() As String
            Get
                Return ResourceManager.GetString("errWhileLoadingGroupList", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property errWhileSearchingNotSelectedCompanies() As String
            Get
                Return ResourceManager.GetString("errWhileSearchingNotSelectedCompanies", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property errWhileSearchingNotSelectedGroups() As String
            Get
                Return ResourceManager.GetString("errWhileSearchingNotSelectedGroups", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property GotoCompany() As String
            Get
                Return ResourceManager.GetString("GotoCompany", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property GotoCompanyWithNum() As String
            Get
                Return ResourceManager.GetString("GotoCompanyWithNum", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property GotoContact() As String
            Get
                Return ResourceManager.GetString("GotoContact", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property GotoContactWithNum() As String
            Get
                Return ResourceManager.GetString("GotoContactWithNum", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property GotoGroup() As String
            Get
                Return ResourceManager.GetString("GotoGroup", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property GotoGroupWithNum() As String
            Get
                Return ResourceManager.GetString("GotoGroupWithNum", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property GotoOpportunity() As String
            Get
                Return ResourceManager.GetString("GotoOpportunity", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property GotoOpportunityWithNum() As String
            Get
                Return ResourceManager.GetString("GotoOpportunityWithNum", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property IconACTPlus() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("IconACTPlus", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LinkToCompanyOfContact() As String
            Get
                Return ResourceManager.GetString("LinkToCompanyOfContact", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LinkToCompanyOfContactWithInfo() As String
            Get
                Return ResourceManager.GetString("LinkToCompanyOfContactWithInfo", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LinkToCurrentCompany() As String
            Get
                Return ResourceManager.GetString("LinkToCurrentCompany", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LinkToCurrentCompanyWithInfo() As String
            Get
                Return ResourceManager.GetString("LinkToCurrentCompanyWithInfo", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LinkToCurrentContact() As String
            Get
                Return ResourceManager.GetString("LinkToCurrentContact", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LinkToCurrentContactWithInfo() As String
            Get
                Return ResourceManager.GetString("LinkToCurrentContactWithInfo", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LinkToCurrentGroup() As String
            Get
                Return ResourceManager.GetString("LinkToCurrentGroup", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LinkToCurrentGroupWithInfo() As String
            Get
                Return ResourceManager.GetString("LinkToCurrentGroupWithInfo", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LinkToCurrentOpportunity() As String
            Get
                Return ResourceManager.GetString("LinkToCurrentOpportunity", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LinkToCurrentOpportunityWithInfo() As String
            Get
                Return ResourceManager.GetString("LinkToCurrentOpportunityWithInfo", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LinkToSelectedOpportunity() As String
            Get
                Return ResourceManager.GetString("LinkToSelectedOpportunity", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LinkToSelectedOpportunityWithInfo() As String
            Get
                Return ResourceManager.GetString("LinkToSelectedOpportunityWithInfo", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend Shared ReadOnly Property Logo16_ACTPlus() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Logo16_ACTPlus", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend Shared ReadOnly Property Logo24_ACTPlus() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Logo24_ACTPlus", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend Shared ReadOnly Property Logo32_ACTPlus() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Logo32_ACTPlus", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend Shared ReadOnly Property Logo48_ACTPlus() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Logo48_ACTPlus", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MenuContactsCompanies() As String
            Get
                Return ResourceManager.GetString("MenuContactsCompanies", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MenuContactsGroups() As String
            Get
                Return ResourceManager.GetString("MenuContactsGroups", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MenuNotSelectedCompanies() As String
            Get
                Return ResourceManager.GetString("MenuNotSelectedCompanies", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MenuNotSelectedGroups() As String
            Get
                Return ResourceManager.GetString("MenuNotSelectedGroups", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MenuSelectedCompanies() As String
            Get
                Return ResourceManager.GetString("MenuSelectedCompanies", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MenuSelectedGroups() As String
            Get
                Return ResourceManager.GetString("MenuSelectedGroups", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property msgNoContactsFound() As String
            Get
                Return ResourceManager.GetString("msgNoContactsFound", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property msgPleaseClickHereToShowCompany() As String
            Get
                Return ResourceManager.GetString("msgPleaseClickHereToShowCompany", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property msgPleaseClickHereToShowContact() As String
            Get
                Return ResourceManager.GetString("msgPleaseClickHereToShowContact", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property msgPleaseClickHereToShowGroup() As String
            Get
                Return ResourceManager.GetString("msgPleaseClickHereToShowGroup", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property msgPleaseClickHereToShowOpportunity() As String
            Get
                Return ResourceManager.GetString("msgPleaseClickHereToShowOpportunity", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property QuestionLinkToCompanyOfContact() As String
            Get
                Return ResourceManager.GetString("QuestionLinkToCompanyOfContact", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property QuestionLinkToCurrentCompany() As String
            Get
                Return ResourceManager.GetString("QuestionLinkToCurrentCompany", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property QuestionLinkToCurrentContact() As String
            Get
                Return ResourceManager.GetString("QuestionLinkToCurrentContact", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property QuestionLinkToCurrentGroup() As String
            Get
                Return ResourceManager.GetString("QuestionLinkToCurrentGroup", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property QuestionLinkToCurrentOpportunity() As String
            Get
                Return ResourceManager.GetString("QuestionLinkToCurrentOpportunity", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property QuestionLinkToSelectedOpportunity() As String
            Get
                Return ResourceManager.GetString("QuestionLinkToSelectedOpportunity", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SearchingContactsFromSelectedCompanies() As String
            Get
                Return ResourceManager.GetString("SearchingContactsFromSelectedCompanies", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SearchingContactsFromSelectedGroups() As String
            Get
                Return ResourceManager.GetString("SearchingContactsFromSelectedGroups", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SearchingNotSelectedCompanies() As String
            Get
                Return ResourceManager.GetString("SearchingNotSelectedCompanies", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SearchingNotSelectedGroups() As String
            Get
                Return ResourceManager.GetString("SearchingNotSelectedGroups", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property templateACTRemotURL() As String
            Get
                Return ResourceManager.GetString("templateACTRemotURL", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property templateHTMLLink() As String
            Get
                Return ResourceManager.GetString("templateHTMLLink", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property templateRTFLink() As String
            Get
                Return ResourceManager.GetString("templateRTFLink", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property templateTextLink() As String
            Get
                Return ResourceManager.GetString("templateTextLink", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TitleLinkToCompanyOfContact() As String
            Get
                Return ResourceManager.GetString("TitleLinkToCompanyOfContact", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TitleLinkToCurrentCompany() As String
            Get
                Return ResourceManager.GetString("TitleLinkToCurrentCompany", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TitleLinkToCurrentContact() As String
            Get
                Return ResourceManager.GetString("TitleLinkToCurrentContact", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TitleLinkToCurrentGroup() As String
            Get
                Return ResourceManager.GetString("TitleLinkToCurrentGroup", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TitleLinkToCurrentOpportunity() As String
            Get
                Return ResourceManager.GetString("TitleLinkToCurrentOpportunity", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TitleLinkToSelectedOpportunity() As String
            Get
                Return ResourceManager.GetString("TitleLinkToSelectedOpportunity", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
