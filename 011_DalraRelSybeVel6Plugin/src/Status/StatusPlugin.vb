' Keeps the host application's second status-bar panel showing the item count of the current
' contact, group or company list next to the count of a fresh query built with that list's sort
' criteria. The host's view-change and list-change events all route to refreshCountInfo. That
' method does nothing unless the plugin is activated, and it picks the list type from the current
' view. It formats the two counts through the shared "of" resource and MSGlobal.singularPlural.
' activate and deactivate only toggle that flag. Errors are shown in message boxes at each level
' instead of being propagated.
Option Strict On

Imports Act.Shared
Imports Act.UI
Imports Act.Framework
Imports Act.UI.Core
Imports Act.Shared.Windows.Forms
Imports Act.UI.Calendar.Views
Imports Act.Shared.Collections
Imports Act.Shared.Diagnostics
Imports Act.Shared.Config
Imports Act.Shared.Utilities

Namespace Status

    Public Class StatusPlugin
        Implements IPlugin
        Implements IHasErrorManager

#Region "Member"

        ''' <summary>
        ''' WithEvents lets the Handles clauses below attach to whichever application object is
        ''' assigned here in the constructor.
        ''' </summary>
        Private WithEvents oActApp As ActApplication

        ''' <summary>
        ''' Set only in the constructor. It stays Nothing if creating the ErrorManager throws.
        ''' </summary>
        Private oErrorManager As IErrorManager
        '---
        Private oActOpt As SybeVelManager

        '---
        Private bActivated As Boolean

#End Region

#Region "Properties"

        Public ReadOnly Property ErrorManager() As IErrorManager Implements IHasErrorManager.ErrorManager
            Get
                Return Me.oErrorManager
            End Get
        End Property

        ''' <summary>
        ''' Starts False, so refreshCountInfo changes nothing until activate has been called.
        ''' </summary>
        Public ReadOnly Property Activated() As Boolean
            Get
                Return Me.bActivated
            End Get
        End Property

#End Region

#Region "New"

        Public Sub New(ByRef actApp As ActApplication, _
                       ByVal actOpt As SybeVelManager)
            '---
            ' nur für dieses Plugin geltende New Code
            '---
            Try
                oActApp = actApp
                oActOpt = actOpt

                '---
                Try
                    ' A failure while creating the error manager is swallowed by the empty catch
                    ' below, and ErrorManager then returns Nothing.
                    If Me.oErrorManager Is Nothing Then
                        Me.oErrorManager = _
                            New ErrorManager("Class: " & Me.GetType.FullName)
                    End If
                Catch ex As Exception
                End Try
            Catch ex As Exception
                MsgBox("Fehler in StatusPlugin.New()" & vbNewLine & vbNewLine & _
                       ex.ToString)
            End Try
        End Sub

#End Region

#Region "Shared Methods"

        Public Sub activate() Implements IPlugin.activate
            'define your own code here. 
            'No pre-conditions apply at this place.
            Try
                ' Only flips the flag. The status panel is not refreshed until the next view or
                ' list change event arrives.
                Me.bActivated = True

            Catch ex As Exception
                MsgBox("Fehler in StatusPlugin.activate()" & vbNewLine & vbNewLine & _
                       ex.ToString)
            End Try
        End Sub

        Public Sub deactivate() Implements IPlugin.deactivate
            'define your own code here. 
            'No pre-conditions apply at this place.
            Try
                Me.bActivated = False

            Catch ex As Exception
                MsgBox("Fehler in StatusPlugin.deactivate()" & vbNewLine & vbNewLine & _
                       ex.ToString)
            End Try
        End Sub

        Public Sub reactivate() Implements IPlugin.reactivate
            Try
                ' Runs deactivate before activate, so the end state is always activated. Each of
                ' those methods reports its own errors, so their failures never reach this catch.
                deactivate()
                activate()

            Catch ex As Exception
                MsgBox("Fehler in StatusPlugin.reactivate()" & vbNewLine & vbNewLine & _
                       ex.ToString)
            End Try
        End Sub

        '---
        '-------------------------------------------------------------------------------
        '---

        Private Sub oActApp_CurrentViewChanged(ByVal sender As Object, _
                                               ByVal e As System.EventArgs) _
            Handles oActApp.CurrentViewChanged
            ' All four host handlers call the same refresh, so switching views and changing any of
            ' the three current lists produce the same recount.
            Try
                '---
                Me.refreshCountInfo()

            Catch ex As Exception
                MsgBox("Fehler in StatusPlugin.oActApp_CurrentViewChanged()" & vbNewLine & vbNewLine & _
                       ex.ToString)
            End Try
        End Sub

        Private Sub oActApp_CurrentContactListChanged(ByVal sender As Object, _
                                                      ByVal e As System.EventArgs) _
            Handles oActApp.CurrentContactListChanged
            Try
                '---
                Me.refreshCountInfo()

            Catch ex As Exception
                MsgBox("Fehler in StatusPlugin.oActApp_CurrentContactListChanged()" & vbNewLine & vbNewLine & _
                       ex.ToString)
            End Try
        End Sub

        Private Sub oActApp_CurrentGroupListChanged(ByVal sender As Object, _
                                                    ByVal e As System.EventArgs) _
            Handles oActApp.CurrentGroupListChanged
            Try
                '---
                Me.refreshCountInfo()

            Catch ex As Exception
                MsgBox("Fehler in StatusPlugin.oActApp_CurrentGroupListChanged()" & vbNewLine & vbNewLine & _
                       ex.ToString)
            End Try
        End Sub

        Private Sub oActApp_CurrentCompanyListChanged(ByVal sender As Object, _
                                                      ByVal e As System.EventArgs) _
            Handles oActApp.CurrentCompanyListChanged
            Try
                '---
                Me.refreshCountInfo()

            Catch ex As Exception
                MsgBox("Fehler in StatusPlugin.oActApp_CurrentCompanyListChanged()" & vbNewLine & vbNewLine & _
                       ex.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' Views other than the three list views fall through the Select without a change, so the
        ''' panel keeps its last text. The same holds while the plugin is deactivated.
        ''' </summary>
        Private Sub refreshCountInfo()
            Try
                If Me.bActivated = True Then
                    ' The branch is chosen from the current view, not from which event fired.
                    Select Case ActGlobal.getCurrentActView(Me.oActApp)
                        Case ActGlobal.ActView.ContactListView
                            ' Panels(1) is the second panel. The first count is the current list's
                            ' size. The second is the Count of a new GetContacts query using that
                            ' list's sort criteria, fetched again on every event. For example, a
                            ' current list of 12 against a query result of 340 calls
                            ' ContactOfContact(12, 340).
                            Me.oActApp.StatusBar.Panels(1).Text = _
                                 Me.ContactOfContact(Me.oActApp.ApplicationState.CurrentContactList.Count, _
                                                    Me.oActApp.ActFramework.Contacts.GetContacts(Me.oActApp.ApplicationState.CurrentContactList.SortCriteria).Count)
                        Case ActGlobal.ActView.GroupListView
                            ' Same pattern as the contact branch, using the current group list and
                            ' a new GetGroups query.
                            Me.oActApp.StatusBar.Panels(1).Text = _
                                 Me.groupOfGroup(Me.oActApp.ApplicationState.CurrentGroupList.Count, _
                                                 Me.oActApp.ActFramework.Groups.GetGroups(Me.oActApp.ApplicationState.CurrentGroupList.SortCriteria).Count)
                        Case ActGlobal.ActView.CompanyListView
                            ' Same pattern as the contact branch, using the current company list
                            ' and a new GetCompanies query.
                            Me.oActApp.StatusBar.Panels(1).Text = _
                                 Me.companyOfCompany(Me.oActApp.ApplicationState.CurrentCompanyList.Count, _
                                                     Me.oActApp.ActFramework.Companies.GetCompanies(Me.oActApp.ApplicationState.CurrentCompanyList.SortCriteria).Count)
                    End Select
                    '---
                End If

            Catch ex As Exception
                MsgBox("Fehler in StatusPlugin.refreshCountInfo()" & vbNewLine & vbNewLine & _
                       ex.ToString)
            End Try
        End Sub

#End Region

#Region "private Functions"
        ''' <summary>
        ''' Puts two texts into the ResSybeVel._of_ format string, in argument order. Each text is
        ''' what MSGlobal.singularPlural returns for a count when given both the singular and the
        ''' plural contact noun.
        ''' </summary>
        Private Function ContactOfContact(ByVal number1 As Integer, ByVal number2 As Integer) As String
            Try
                Return String.Format(ResSybeVel._of_, _
                                      MSGlobal.singularPlural(number1, ResSybeVel.Contact, ResSybeVel.Contacts), _
                                      MSGlobal.singularPlural(number2, ResSybeVel.Contact, ResSybeVel.Contacts))

            Catch ex As Exception
                MsgBox("Fehler bei der Function contactOfContact!" & vbNewLine & vbNewLine & _
                       ex.Message)
                ' The empty string is written straight to the panel by refreshCountInfo, so a
                ' formatting failure blanks the count text instead of keeping the old value.
                Return String.Empty
            End Try

        End Function

        ''' <summary>
        ''' Same formatting as ContactOfContact, with the group nouns.
        ''' </summary>
        Private Function groupOfGroup(ByVal number1 As Integer, ByVal number2 As Integer) As String
            Try
                Return String.Format(ResSybeVel._of_, _
                                      MSGlobal.singularPlural(number1, ResSybeVel.Group, ResSybeVel.Groups), _
                                      MSGlobal.singularPlural(number2, ResSybeVel.Group, ResSybeVel.Groups))

            Catch ex As Exception
                MsgBox("Fehler bei der Function groupOfGroup!" & vbNewLine & vbNewLine & _
                       ex.Message)
                Return String.Empty
            End Try
        End Function

        ''' <summary>
        ''' Same formatting as ContactOfContact, with the company nouns.
        ''' </summary>
        Private Function companyOfCompany(ByVal number1 As Integer, ByVal number2 As Integer) As String
            Try
                Return String.Format(ResSybeVel._of_, _
                                      MSGlobal.singularPlural(number1, ResSybeVel.Company, ResSybeVel.Companies), _
                                      MSGlobal.singularPlural(number2, ResSybeVel.Company, ResSybeVel.Companies))

            Catch ex As Exception
                MsgBox("Fehler bei der Function companyOfCompany!" & vbNewLine & vbNewLine & _
                       ex.Message)
                Return String.Empty
            End Try
        End Function

#End Region

    End Class
End Namespace
