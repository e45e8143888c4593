' Wraps one Act! contact and uses the application passed to the constructor to look up the groups,
' companies and opportunities linked to it. loadByContact must run before any lookup, because each
' lookup reads the stored contact. Results are sorted by the sort criteria of the application's
' current list of the matching kind. On any exception a lookup shows a message box and returns
' Nothing.
Imports [Shared] = Act.Framework.Shared
Imports Act.Shared.Collections
Imports Act.Shared.Diagnostics
Imports Act.Framework.MutableEntities
Imports Act.UI
Imports Act.UI.Widgets
Imports System
Imports Act.Shared.Windows.Forms
Imports System.Windows.Forms


Namespace Entity
Public Class ActContact
  Implements IHasErrorManager


  Private WithEvents oActApp As Act.UI.ActApplication

  Private oErrorManager As IErrorManager

  Private _Contact As Act.Framework.Contacts.Contact
  Public ReadOnly Property Entity As Act.Framework.Contacts.Contact
    Get
      Return Me._Contact
    End Get
  End Property


  Public ReadOnly Property ErrorManager As IErrorManager Implements IHasErrorManager.ErrorManager
    Get
      Return oErrorManager
    End Get
  End Property


  Public Sub New(ByRef actApp As Act.UI.ActApplication)
    Try
      Me.oActApp = actApp


      ' If building the error manager throws, the exception is swallowed and ErrorManager stays
      ' Nothing.
      Try
        If (oErrorManager Is Nothing) Then
          oErrorManager = New ErrorManager("Class: " & Me.GetType.FullName)
        End If
      Catch ex As Exception

      End Try

    Catch ex As Exception
      MsgBox("Fehler in ActContact.New()" & vbNewLine & vbNewLine & ex.ToString())
    End Try


  End Sub


  Public Function loadByContact(ByVal contact As Act.Framework.Contacts.Contact) As Integer
    ' Only stores the contact; no query runs here and no value is explicitly returned.
    Me._Contact = contact
  End Function


  Public Function getGroups() As Act.Framework.Groups.GroupList
    Dim groups As Act.Framework.Groups.GroupList
    Try
      ' Groups come from static membership of the contact, ordered like the group list currently
      ' shown in the application.
      groups = Me.oActApp.ActFramework.Groups.GetGroupsByStaticContact(Me._Contact, Me.oActApp.ApplicationState.CurrentGroupList.SortCriteria)
      Return groups
    Catch ex As Exception
      MsgBox("Fehler in ActContact.getGroups()" & vbNewLine & vbNewLine & ex.ToString())
      Return Nothing
    End Try
  End Function


  Public Function getCompanies() As Act.Framework.Companies.CompanyList
    Dim companies As Act.Framework.Companies.CompanyList
    Try
      companies = Me.oActApp.ActFramework.Companies.GetCompaniesByStaticContact(Me._Contact, Me.oActApp.ApplicationState.CurrentCompanyList.SortCriteria)
      Return companies
    Catch ex As Exception
      MsgBox("Fehler in ActContact.getCompanies()" & vbNewLine & vbNewLine & ex.ToString())
      Return Nothing
    End Try
  End Function


  Public Function getOpportunities() As Act.Framework.Opportunities.OpportunityList
    Dim opportunities As Act.Framework.Opportunities.OpportunityList
    Try
      ' Unlike the other lookups this passes the contact's ID, so a Nothing contact fails here
      ' with a NullReferenceException, which the Catch reports before returning Nothing.
      opportunities = Me.oActApp.ActFramework.Opportunities.GetOpportunitiesByContact(Me._Contact.ID, Me.oActApp.ApplicationState.CurrentOpportunities.SortCriteria, Nothing)
      Return opportunities
    Catch ex As Exception
      MsgBox("Fehler in ActContact.getOpportunities()" & vbNewLine & vbNewLine & ex.ToString())
      Return Nothing
    End Try
  End Function


End Class
End Namespace
