' Wraps one contact from the Act framework and looks up the groups, companies and opportunities
' linked to it, using the framework managers of the ActApplication given to the constructor. A
' caller creates the object, hands it a Contact with loadByContact, then calls any of the get
' methods. Each get method reads that stored contact and the sort criteria of the matching current
' list in the application state. On any exception, a get method shows it through ErrorMsgBox and
' returns Nothing.
Option Strict On
Option Explicit On 
Imports Act.Framework
Imports Act.Framework.Contacts
Imports Act.Framework.Groups
Imports Act.Framework.Companies
Imports Act.Framework.Opportunities
Imports Act.Framework.AccountingEntries

Namespace Entity
Public Class ActContact
    Implements IHasErrorManager

#Region " declarations "
    ''' <summary>
    ''' Application handle from the constructor; every lookup goes through its ActFramework managers
    ''' and its ApplicationState.
    ''' </summary>
    Private WithEvents oActApp As Act.UI.ActApplication
    Private oErrorManager As IErrorManager
    ''' <summary>
    ''' Set only by loadByContact and read by every get method, so a contact must be loaded before
    ''' any of them is called.
    ''' </summary>
    Private _Contact As Act.Framework.Contacts.Contact
#End Region

#Region " properties "
    Public ReadOnly Property Entity() As Contact
        Get
            Return _Contact
        End Get
    End Property

    Public ReadOnly Property ErrorManager() As IErrorManager Implements IHasErrorManager.ErrorManager
        Get
            Return oErrorManager
        End Get
    End Property
#End Region

#Region " ctor "
    ''' <summary>
    ''' A failure while creating the error manager is swallowed, which leaves ErrorManager as
    ''' Nothing; any other exception is shown by ErrorMsgBox.
    ''' </summary>
    Public Sub New(ByRef actApp As Act.UI.ActApplication)
        Try
            oActApp = actApp
            ' Initialize new ErrorManager:
            Try
                If (oErrorManager Is Nothing) Then
                    oErrorManager = New ErrorManager("Class: " & Me.GetType.FullName)
                End If
            Catch
            End Try
        Catch ex As System.Exception
            ErrorMsgBox(ex)
        End Try
    End Sub
#End Region

#Region " methods "
    ''' <summary>
    ''' Only stores the reference; no lookup runs until a get method is called.
    ''' </summary>
    Public Function loadByContact(ByVal contact As Contact) As Integer
        _Contact = contact
    End Function

    Public Function getGroups() As GroupList
        Try
            Dim oGroupList As GroupList
            Dim oGroupManager As GroupManager
            oGroupManager = oActApp.ActFramework.Groups
            ' Groups come back ordered like the group list currently open in the application.
            oGroupList = oGroupManager.GetGroupsByStaticContact(_Contact, oActApp.ApplicationState.CurrentGroupList.SortCriteria)
            Return oGroupList
        Catch ex As Exception
            ErrorMsgBox(ex)
            Return Nothing
        End Try
    End Function

    Public Function getCompanies() As CompanyList
        Try
            Dim oCompanyList As CompanyList
            Dim oCompanyManager As CompanyManager
            oCompanyManager = oActApp.ActFramework.Companies
            oCompanyList = oCompanyManager.GetCompaniesByStaticContact(_Contact, oActApp.ApplicationState.CurrentCompanyList.SortCriteria)
            Return oCompanyList
        Catch ex As Exception
            ErrorMsgBox(ex)
            Return Nothing
        End Try
    End Function

    Public Function getOpportunities() As OpportunityList
        Try
            Dim oOpportunityList As OpportunityList
            Dim oOpportunityManager As OpportunityManager
            oOpportunityManager = oActApp.ActFramework.Opportunities
            ' Unlike groups and companies, opportunities are looked up by the contact's ID, so
            ' calling this with no contact loaded fails here and the method returns Nothing.
            oOpportunityList = oOpportunityManager.GetOpportunitiesByContact(_Contact.ID, oActApp.ApplicationState.CurrentOpportunities.SortCriteria, Nothing)
            Return oOpportunityList
        Catch ex As Exception
            ErrorMsgBox(ex)
            Return Nothing
        End Try
    End Function

#End Region

End Class
End Namespace
