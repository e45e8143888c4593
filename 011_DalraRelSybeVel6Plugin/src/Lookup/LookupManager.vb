' Turns search input into Act framework lookups and shows their results in the host application.
' Search builds a LookupCriteriaUnit tree from text, a phrase mode and a field array. getLookup
' converts that unit to criteria and runs the Replace, Append or Narrow lookup for the unit's
' region, with Append and Narrow combined with the application's current query for that region.
' showLookupInACT or getListFromLookup then consumes the resulting Lookup. Lookup failures are
' recorded in the class's error manager or shown in a message box, never raised, and a resource
' class at the end loads the embedded lookup resources on first use.
Imports System.Windows.Forms
Imports Act.Framework
Imports Act.Framework.Lookups
Imports Act.Shared.Collections
Imports Act.Shared.Diagnostics
Imports Act.UI
Imports Act.UI.Activities.Views
Imports Act.UI.Calendar.Views

Namespace Lookup

''' <summary>
''' Keeps one application and its framework for every call; each public method catches its own
''' exceptions and answers with Nothing or -1 instead of throwing.
''' </summary>
Public Class LookupManager
    Implements IHasErrorManager

    ''' <summary>
    ''' Both are assigned once, in the constructor; WithEvents lets event handlers attach to the
    ''' application and its framework.
    ''' </summary>
    Private WithEvents oActApp As ActApplication
    Private WithEvents oACTFramework As ActFramework

    ''' <summary>
    ''' getLookup, showLookupInACT and TrySetCurrentOpportunityList write messages here, so callers
    ''' can read the latest one through ErrorManager.
    ''' </summary>
    Private oErrorManager As IErrorManager
    Public ReadOnly Property ErrorManager() As IErrorManager Implements IHasErrorManager.ErrorManager
        Get
            Return oErrorManager
        End Get
    End Property

    ''' <summary>
    ''' The framework is read from the given application, so both fields refer to the same session;
    ''' any failure here is shown in a message box instead of being thrown.
    ''' </summary>
    Public Sub New(ByRef actApp As ActApplication)
        Try

            oActApp = actApp
            oACTFramework = actApp.ActFramework

            Try
                If oErrorManager Is Nothing Then
                    ' The label carries the full name of the instance's runtime type.
                    oErrorManager = New ErrorManager("Class: " & Me.GetType().FullName)
                End If
            Catch ex As Exception
            End Try

        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds criteria from the unit, then picks the framework call by the unit's region and by
    ''' lSuchArt: Ersetzen runs the Replace variant, Hinzufügen the Append variant and Eingrenzen
    ''' the Narrow variant. The last two also pass the application's current query of that region.
    ''' Unknown regions or modes return Nothing. A failing framework call stores its message in the
    ''' error manager and returns Nothing, while a failure in building the criteria shows a message
    ''' box.
    ''' </summary>
    Public Function getLookup(ByVal lSuchArt As ACTSuchModus, oLookupUnit As LookupCriteriaUnit) As Act.Framework.Lookups.Lookup
        Try
            Dim region As ActGlobal.ActRegion = oLookupUnit.ActRegion
            If region = ActGlobal.ActRegion.UNKNOWN Then
            End If

            ' Criteria are built before the region is checked, so they are built even when the
            ' region then yields Nothing.
            Dim criteria As Act.Framework.Lookups.Criteria() = oLookupUnit.buildLookupCriteria(oACTFramework)

            Try
                Select Case region
                    Case ActGlobal.ActRegion.Contact
                        Select Case lSuchArt
                            Case ACTSuchModus.Ersetzen
                                ' Only the contact Replace call takes the two extra flags; the
                                ' other regions' Replace calls receive the criteria alone.
                                Return oACTFramework.Lookups.LookupContactsReplace(criteria, True, True)
                            Case ACTSuchModus.Hinzufügen
                                ' Append and Narrow both take the current contact query from the
                                ' application state, so their result depends on what the user is
                                ' looking at now.
                                Return oACTFramework.Lookups.LookupContactsAppend(criteria, oActApp.ApplicationState.CurrentContactQuery)
                            Case ACTSuchModus.Eingrenzen
                                Return oACTFramework.Lookups.LookupContactsNarrow(criteria, oActApp.ApplicationState.CurrentContactQuery)
                            Case Else
                                Return Nothing
                        End Select
                    Case ActGlobal.ActRegion.Group
                        Select Case lSuchArt
                            Case ACTSuchModus.Ersetzen
                                Return oACTFramework.Lookups.LookupGroupsReplace(criteria)
                            Case ACTSuchModus.Hinzufügen
                                Return oACTFramework.Lookups.LookupGroupsAppend(criteria, oActApp.ApplicationState.CurrentGroupQuery)
                            Case ACTSuchModus.Eingrenzen
                                Return oACTFramework.Lookups.LookupGroupsNarrow(criteria, oActApp.ApplicationState.CurrentGroupQuery)
                            Case Else
                                Return Nothing
                        End Select
                    Case ActGlobal.ActRegion.Company
                        Select Case lSuchArt
                            Case ACTSuchModus.Ersetzen
                                Return oACTFramework.Lookups.LookupCompaniesReplace(criteria)
                            Case ACTSuchModus.Hinzufügen
                                Return oACTFramework.Lookups.LookupCompaniesAppend(criteria, oActApp.ApplicationState.CurrentCompanyQuery)
                            Case ACTSuchModus.Eingrenzen
                                Return oACTFramework.Lookups.LookupCompaniesNarrow(criteria, oActApp.ApplicationState.CurrentCompanyQuery)
                            Case Else
                                Return Nothing
                        End Select
                    Case ActGlobal.ActRegion.Opportunity
                        Select Case lSuchArt
                            Case ACTSuchModus.Ersetzen
                                Return oACTFramework.Lookups.LookupOpportunitiesReplace(criteria)
                            Case ACTSuchModus.Hinzufügen
                                Return oACTFramework.Lookups.LookupOpportunitiesAppend(criteria, oActApp.ApplicationState.CurrentOpportunityQuery)
                            Case ACTSuchModus.Eingrenzen
                                Return oACTFramework.Lookups.LookupOpportunitiesNarrow(criteria, oActApp.ApplicationState.CurrentOpportunityQuery)
                            Case Else
                                Return Nothing
                        End Select
                    ' Any region other than the four handled here, including UNKNOWN, returns
                    ' Nothing.
                    Case Else
                        Return Nothing
                End Select
            Catch ex As Exception
                ' Framework errors are recorded rather than shown, so the caller decides whether
                ' to display them.
                Me.ErrorManager.SetError(ex.Message)
                Return Nothing
            End Try

        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Dispatches on the lookup's runtime type name, compared as a string, so only these four exact
    ''' classes match and any other type yields Nothing. Each branch fetches the full entity list by
    ''' passing Nothing. A Nothing lookup throws on GetType; the handler shows that in a message box
    ''' and returns Nothing.
    ''' </summary>
    Public Function getListFromLookup(ByVal lookup As Act.Framework.Lookups.Lookup) As MutableEntities.MutableEntityList
        Try
            If lookup.GetType.ToString = "Act.Framework.Lookups.ContactLookup" Then
                Return DirectCast(lookup, Act.Framework.Lookups.ContactLookup).GetContacts(Nothing)
            ElseIf lookup.GetType.ToString = "Act.Framework.Lookups.GroupLookup" Then
                Return DirectCast(lookup, Act.Framework.Lookups.GroupLookup).GetGroups(Nothing)
            ElseIf lookup.GetType.ToString = "Act.Framework.Lookups.CompanyLookup" Then
                Return DirectCast(lookup, Act.Framework.Lookups.CompanyLookup).GetCompanies(Nothing)
            ElseIf lookup.GetType.ToString = "Act.Framework.Lookups.OpportunityLookup" Then
                Return DirectCast(lookup, Act.Framework.Lookups.OpportunityLookup).GetOpportunities(Nothing)
            Else
                Return Nothing
            End If

        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' zeigt in ACT die Kontakt, Group, company oder Opportunity im passenden View
    ''' </summary>
    ''' <param name="Lookup">das Lookup Enitty zur Anzeige</param>
    ''' <returns>Anzahl der angezeigten Enitites (-1 bei Fehler)</returns>
    Public Function showLookupInACT(ByVal Lookup As Act.Framework.Lookups.Lookup) As Integer
        Try
            ' Clearing first means the error manager afterwards reflects only this call.
            Me.ErrorManager.ClearError()

            ' Stays -1 for a lookup of none of the four types, the documented error value, while 0
            ' means a recognised lookup with no matches.
            Dim nrEntities As Integer = -1
            If Lookup.GetType.ToString = "Act.Framework.Lookups.ContactLookup" Then
                Dim oContactLookup As Act.Framework.Lookups.ContactLookup = DirectCast(Lookup, Act.Framework.Lookups.ContactLookup)
                Dim oContacts As Act.Framework.Contacts.ContactList = oContactLookup.GetContacts(Nothing)
                nrEntities = oContacts.Count
                ' The count decides the view: 0 leaves the UI unchanged, 1 opens the single record
                ' and anything larger opens the list.
                Select Case nrEntities
                    Case 0      'nix
                    Case 1
                        ' show the detail view if a single contact is returned.
                        oActApp.UILookupManager.LookupContacts(oContactLookup, False)
                        oActApp.UIContactManager.ShowDetailView()
                    Case Else
                        ' The UI lookup is set before the view switch, in the same order as the
                        ' single-contact case.
                        oActApp.UILookupManager.LookupContacts(oContactLookup, False)
                        oActApp.UIContactManager.ShowListView()
                End Select

            ElseIf Lookup.GetType.ToString = "Act.Framework.Lookups.GroupLookup" Then
                Dim oGroupLookup As Act.Framework.Lookups.GroupLookup = DirectCast(Lookup, Act.Framework.Lookups.GroupLookup)
                Dim oGroups As Act.Framework.Groups.GroupList = oGroupLookup.GetGroups(Nothing)
                nrEntities = oGroups.Count
                Select Case nrEntities
                    Case 0      'nix
                    Case 1
                        ' A single group is shown without the UI lookup manager: the wait cursor
                        ' is set, the lookup and its list become the current group query and list,
                        ' and ShowGroup receives oGroups(0), the only entry when Count is 1.
                        Me.oActApp.Cursor = Cursors.WaitCursor
                        oActApp.ApplicationState.CurrentGroupQuery = oGroupLookup
                        oActApp.ApplicationState.CurrentGroupList = oGroups
                        oActApp.UIGroupManager.ShowGroup(oGroups(0))
                        Me.oActApp.Cursor = Cursors.Default
                    Case Else
                        ' For several groups the UI lookup receives the group list, whereas the
                        ' company branch below passes the lookup object itself.
                        oActApp.UILookupManager.LookupGroups(oGroups)
                        oActApp.UIGroupManager.ShowListView()
                End Select

            ElseIf Lookup.GetType.ToString = "Act.Framework.Lookups.CompanyLookup" Then
                Dim oCompanyLookup As Act.Framework.Lookups.CompanyLookup = DirectCast(Lookup, Act.Framework.Lookups.CompanyLookup)
                Dim oCompanies As Act.Framework.Companies.CompanyList = oCompanyLookup.GetCompanies(Nothing)
                nrEntities = oCompanies.Count
                Select Case nrEntities
                    Case 0      'nix
                    Case 1
                        ' Mirrors the single-group steps, with the company query, list and view.
                        Me.oActApp.Cursor = Cursors.WaitCursor
                        oActApp.ApplicationState.CurrentCompanyQuery = oCompanyLookup
                        oActApp.ApplicationState.CurrentCompanyList = oCompanies
                        oActApp.UICompanyManager.ShowCompany(oCompanies(0))
                        Me.oActApp.Cursor = Cursors.Default
                    Case Else
                        ' The False flag is passed the same way as in the contact branch.
                        oActApp.UILookupManager.LookupCompanies(oCompanyLookup, False)
                        oActApp.UICompanyManager.ShowListView()
                End Select

            ElseIf Lookup.GetType.ToString = "Act.Framework.Lookups.OpportunityLookup" Then
                Dim oOpportunityLookup As Act.Framework.Lookups.OpportunityLookup = DirectCast(Lookup, Act.Framework.Lookups.OpportunityLookup)
                Dim oOpportunities As Act.Framework.Opportunities.OpportunityList = oOpportunityLookup.GetOpportunities(Nothing)
                nrEntities = oOpportunities.Count
                Select Case nrEntities
                    Case 0      'nix
                    Case 1
                        ' Opportunities follow the same steps for one or many hits and differ only
                        ' in the final view. If no opportunity list is current yet, the list view
                        ' is opened first. The results are then set through
                        ' TrySetCurrentOpportunityList, a failure shows an exclamation box, and
                        ' the view switch still happens afterwards.
                        If oActApp.ApplicationState.CurrentOpportunities Is Nothing Then
                            oActApp.UIOpportunityManager.ShowListView()
                        End If
                        If Not TrySetCurrentOpportunityList(oOpportunities, oOpportunityLookup) Then
                            ErrorManager.ShowError(MsgBoxStyle.Exclamation, MSGlobal.ProductDisplayName)
                        End If
                        oActApp.UIOpportunityManager.ShowDetailView()
                    Case Else
                        If oActApp.ApplicationState.CurrentOpportunities Is Nothing Then
                            oActApp.UIOpportunityManager.ShowListView()
                        End If
                        If Not TrySetCurrentOpportunityList(oOpportunities, oOpportunityLookup) Then
                            ErrorManager.ShowError(MsgBoxStyle.Exclamation, MSGlobal.ProductDisplayName)
                        End If
                        oActApp.UIOpportunityManager.ShowListView()
                End Select

            End If

            ' Example: a contact lookup with 3 matches switches to the list view and returns 3; a
            ' group lookup with no matches changes nothing and returns 0.
            Return nrEntities

        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
            Return -1
        End Try

    End Function


    ''' <summary>
    ''' Only builds a criteria unit, without running it; the result is meant for getLookup.
    ''' exactPhrase searches the whole text as one term across all given fields joined by Or.
    ''' oneWord matches any single word in any field. allWords makes one Or-unit per word under an
    ''' And parent, so every word must appear in some field. The region reaches the unit only in the
    ''' allWords case, and text with no words left gives Nothing.
    ''' </summary>
    Public Function Search(ByVal sSearchText As String, oPhraseModus As PhraseModus, region As ActGlobal.ActRegion, oFieldArray As Fields.ActFieldArray) As LookupCriteriaUnit
        Try
            Dim oLookupUnit As LookupCriteriaUnit

            Select Case oPhraseModus
                Case PhraseModus.exactPhrase
                    oLookupUnit = New LookupCriteriaUnit(sSearchText, OperatorEnum.strContain, oFieldArray.Items, LogicalOperator.OrOperator)
                Case PhraseModus.oneWord
                    ' Example: "red  apple" splits on single spaces into red, an empty piece from
                    ' the double space, and apple; removing empty strings leaves two terms.
                    Dim searchTerms As String() = MSGlobal.removeItem(sSearchText.Split(" "c), String.Empty)
                    If searchTerms Is Nothing Then Return Nothing
                    If searchTerms.Length = 0 Then
                        Return Nothing
                    End If
                    oLookupUnit = New LookupCriteriaUnit(searchTerms, OperatorEnum.strContain, oFieldArray.Items, LogicalOperator.OrOperator)
                Case PhraseModus.allWords
                    Dim searchTerms As String() = MSGlobal.removeItem(sSearchText.Split(" "c), String.Empty)
                    If searchTerms Is Nothing Then Return Nothing
                    If searchTerms.Length = 0 Then
                        Return Nothing
                    End If
                    ' units(n - 1) declares n slots, all Nothing at first; with two terms that is
                    ' units(1), two slots, which the loop fills.
                    Dim units(searchTerms.Length - 1) As LookupCriteriaUnit
                    oLookupUnit = New LookupCriteriaUnit(units, LogicalOperator.AndOperator, region)
                    For index As Integer = 0 To searchTerms.Length - 1
                        ' Each child unit gets the parent as its last argument and searches one
                        ' word across all fields.
                        oLookupUnit.UnitArray(index) = New LookupCriteriaUnit(searchTerms(index), OperatorEnum.strContain, oFieldArray.Items, LogicalOperator.OrOperator, oLookupUnit)
                    Next
                Case Else
                    ' Phrase modes outside the three known ones produce Nothing.
                    oLookupUnit = Nothing
            End Select


            Return oLookupUnit
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Sets the application's current opportunity list by calling SetCurrentOpportunityList on the
    ''' application state by name at run time, passing the list and the lookup as its two arguments.
    ''' Returns False when no application is held, or when the call throws, in which case the
    ''' message is stored in the error manager. Otherwise it returns the call's Boolean result, or
    ''' True when the call returns anything that is not a Boolean.
    ''' </summary>
    Private Function TrySetCurrentOpportunityList(ByVal OpportunityList As Opportunities.OpportunityList, ByVal OpportunityLookup As Opportunities.IOpportunitySource) As Boolean
        Dim oResult As Object = Nothing
        ' Assigning the function name sets the default return, so the early Exit Function yields
        ' False.
        TrySetCurrentOpportunityList = False
        If oActApp Is Nothing Then Exit Function

        'Call ActApplicationState.SetCurrentOpportunityList via lateBinding....
        Try
            oResult = Reflect.InvokeMethod(oActApp.ApplicationState, "SetCurrentOpportunityList", New Object() {OpportunityList, OpportunityLookup}, True)
        Catch ex As Exception
            oErrorManager.SetError(ex.Message)
            Return False
        End Try
        ' A non-Boolean result, including Nothing, counts as success.
        If TypeOf (oResult) Is Boolean Then
            TrySetCurrentOpportunityList = CBool(oResult)
        Else
            TrySetCurrentOpportunityList = True
        End If
    End Function


    ''' <summary>
    ''' In getLookup, values 0, 1 and 2 select Replace, Append and Narrow; any other value makes it
    ''' return Nothing.
    ''' </summary>
    Public Enum ACTSuchModus
        Ersetzen = 0
        Hinzufügen = 1
        Eingrenzen = 2
    End Enum

    ''' <summary>
    ''' Chooses how Search splits the text into criteria units.
    ''' </summary>
    Public Enum PhraseModus
        exactPhrase
        oneWord
        allWords
    End Enum

End Class

#Region " Resources "

''' <summary>
''' Creates one shared ResourceManager over this assembly's embedded lookup resources the first time
''' it is requested; Culture is only stored here and stays Nothing until it is set.
''' </summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"), _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
 Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
Friend Class ResLookup

    Private Shared resourceMan As Global.System.Resources.ResourceManager

    Private Shared resourceCulture As Global.System.Globalization.CultureInfo

    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Friend Sub New()
        MyBase.New()
    End Sub

    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            ' Built on first access and cached in the shared field for later calls.
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("DalraRel.SybeVel6.Plugin.ResLookup", GetType(ResLookup).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property

    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set(ByVal value As Global.System.Globalization.CultureInfo)
            resourceCulture = value
        End Set
    End Property
End Class

#End Region

End Namespace
