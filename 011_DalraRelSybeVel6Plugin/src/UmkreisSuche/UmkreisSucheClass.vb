' Runs a radius search around the postal code of the record open in a detail view of the host
' application, then makes every record of the same kind whose postal code and country match a code
' inside the search area the current list. runUmkreisSuche checks the configured field names,
' reads the start ZIP and country from the current record, and lets the user edit them and the
' radius in FormUmkreisSuche. It then opens a modal StatusForm1 that is handed
' runUmkreisSuche_Start and Cancel. runUmkreisSuche_Start normalises the ZIP, gets coordinates
' through MSGeoDatManager, builds a latitude/longitude box, queries records for each ZIP in the
' box, collects unique IDs and loads them as the current list. Region, field names, start values,
' radius and cancel flag are shared through fields, so runUmkreisSuche must fill them before the
' status form triggers the start handler.
Imports Act.Framework.ActFramework
Imports DalraRel.SybeVel6.Plugin.ErrorHandling

Namespace UmkreisSuche

    ''' <summary>
    ''' Keeps the state of one search between the dialog step and the status-form step. An instance
    ''' can be run again, and the radius accepted last time is offered on the next run, because only
    ''' the constructor and the dialog result write m_dDistance.
    ''' </summary>
    Public Class UmkreisSucheClass

        Inherits BaseErrorMessage

        ''' <summary>
        ''' Host application; used for the framework lookups, the application state, the status bar,
        ''' and as owner of both dialogs.
        ''' </summary>
        Private WithEvents m_oActApp As Act.UI.ActApplication
        ''' <summary>
        ''' Geo data source, created in the constructor; runUmkreisSuche_Start re-creates it only if
        ''' it is Nothing and initialises its country list again before using it.
        ''' </summary>
        Dim m_oMSGeoDat As MSGeoDatManager
        ''' <summary>
        ''' Record kind the search runs in; it selects the required detail view, the region fields
        ''' are loaded from, the lookup type and the list that receives the result.
        ''' </summary>
        Dim m_oActRegion As ActGlobal.ActRegion
        ''' <summary>
        ''' Name of the postal-code field, used both to read the start value and as the column of
        ''' the Equals criterion in every lookup.
        ''' </summary>
        Dim m_sFieldZIP As String
        Dim m_sFieldCountry As String
        ''' <summary>
        ''' Start postal code: read from the current record, replaced by the dialog text, then
        ''' overwritten in runUmkreisSuche_Start by the country-specific formatting, so the final
        ''' status message shows the formatted value.
        ''' </summary>
        Dim m_sStartZIP As String
        ''' <summary>
        ''' Start country name as typed or picked in the dialog; converted to a numeric code with
        ''' GetCountryCodeFromCountry, where -1 stops the run.
        ''' </summary>
        Dim m_sStartCountry As String
        ''' <summary>
        ''' Radius in kilometres, since TryCalculateAreaCoordinates multiplies it by 1000 to get
        ''' metres; starts at 10.
        ''' </summary>
        Dim m_dDistance As Double
        ''' <summary>
        ''' Cancel flag shared between the Cancel handler and the search loop, which reads it once
        ''' per ZIP right after pumping window messages.
        ''' </summary>
        Dim m_Cancel As Boolean

        ''' <summary>
        ''' ClearError resets the inherited error state before anything can fail, and the 10 km
        ''' default is what the first dialog shows.
        ''' </summary>
        Public Sub New(ByRef actApp As Act.UI.ActApplication)
            MyBase.New()

            'Set ActApp
            m_oActApp = actApp

            'Init error management
            ClearError()

            'Init MSGeoDat instance
            m_oMSGeoDat = New MSGeoDatManager(m_oActApp)

            'Set init distance
            m_dDistance = 10
        End Sub

        ''' <summary>
        ''' Entry point: validates configuration, reads start values from the current record, runs
        ''' the dialog and then the modal status form whose start handler performs the search. Each
        ''' early exit records an error first, except the user cancelling the dialog, which ends the
        ''' run without one.
        ''' </summary>
        Public Sub runUmkreisSuche(ByVal oActRegion As ActGlobal.ActRegion, _
                                   ByVal sFieldZIP As String, _
                                   ByVal sFieldCountry As String)

            Dim sCountryList As List(Of String)
            Dim dlgUmkreisSuche As FormUmkreisSuche
            Dim oCurrentEntity As Act.Framework.MutableEntities.MutableEntity = Nothing

            'Init error management
            ClearError()

            'Save properties
            m_oActRegion = oActRegion
            m_sFieldZIP = sFieldZIP
            m_sFieldCountry = sFieldCountry

            '################################################################################
            'CHECK CONFIG
            '################################################################################
            If String.IsNullOrEmpty(m_sFieldZIP) = True Then
                ' Both field names are required; an empty or Nothing name stops the run before any
                ' record is touched, and the message includes the product display name.
                SetError(ResUmkreisSuche.ErrPleaseSpecifyAZIPCodeFieldInXPreferences, _
                         MSGlobal.ProductDisplayName)
                Exit Sub
            End If
            If String.IsNullOrEmpty(m_sFieldCountry) = True Then
                SetError(ResUmkreisSuche.ErrPleaseSpecifyACountryFieldInXPreferences, _
                         MSGlobal.ProductDisplayName)
                Exit Sub
            End If

            '################################################################################
            'GET CURRENT ENTITY + CITY + COUNTRY
            '################################################################################
            If TryGetCurrentEntity(oCurrentEntity) = False Then Exit Sub
            ' TryGetCurrentEntity only succeeds in the detail view matching m_oActRegion. An empty
            ' field value still passes, because TryGetFieldValue turns Nothing into an empty
            ' string, so the user can type the start values in the dialog instead.
            If TryGetFieldValue(oCurrentEntity, m_sFieldZIP, m_sStartZIP) = False Then Exit Sub
            If TryGetFieldValue(oCurrentEntity, m_sFieldCountry, m_sStartCountry) = False Then Exit Sub

            '#############################################################################
            'GET COUNTRY LIST - aus unerfindlichen Gründen funktioniert das in der Main Sub nicht...
            '#############################################################################
            sCountryList = Nothing
            ' A failed initialisation stops before the dialog is built; runUmkreisSuche_Start
            ' calls TryInitCountryList again itself before resolving the country.
            If m_oMSGeoDat.TryInitCountryList = False Then
                SetError(m_oMSGeoDat, ResUmkreisSuche.ErrCouldNotCreateMSGeoDatCountryList)
                Exit Sub
            End If

            '################################################################################
            'GET DIALOG: UMKREISSUCHE
            '################################################################################
            'Create dialog box
            dlgUmkreisSuche = New FormUmkreisSuche()
            ' The record's values become editable defaults, and the radius comes from m_dDistance,
            ' so a repeated run offers the radius the user accepted last time.
            dlgUmkreisSuche.txbZIP.Text = m_sStartZIP
            dlgUmkreisSuche.cbxCountry.Text = m_sStartCountry
            ' Country names in the language chosen by GetCurrentUICulture, which is only ever "en"
            ' or "de", fill the drop-down.
            dlgUmkreisSuche.cbxCountry.Items.AddRange(m_oMSGeoDat.GetCountryNamesFromCulture(GetCurrentUICulture()).ToArray())
            ' Suggest-mode autocomplete over the list items is only switched on when there are
            ' items to suggest from; with none, autocomplete is turned off entirely.
            If dlgUmkreisSuche.cbxCountry.Items.Count = 0 Then
                dlgUmkreisSuche.cbxCountry.AutoCompleteMode = AutoCompleteMode.None
                dlgUmkreisSuche.cbxCountry.AutoCompleteSource = AutoCompleteSource.None
            Else
                dlgUmkreisSuche.cbxCountry.AutoCompleteMode = AutoCompleteMode.Suggest
                dlgUmkreisSuche.cbxCountry.AutoCompleteSource = AutoCompleteSource.ListItems
            End If
            ' numRadius holds a Decimal, so the Double is converted here and converted back when
            ' the value is read after the dialog.
            dlgUmkreisSuche.numRadius.Value = m_dDistance

            'Show dialog and return
            If dlgUmkreisSuche.ShowDialog(m_oActApp) = DialogResult.Cancel Then
                'Exit
                Exit Sub
            Else
                ' Any dialog result other than Cancel counts as acceptance; the edited values
                ' overwrite the fields that runUmkreisSuche_Start reads.
                m_sStartZIP = dlgUmkreisSuche.txbZIP.Text
                m_sStartCountry = dlgUmkreisSuche.cbxCountry.Text
                m_dDistance = dlgUmkreisSuche.numRadius.Value
            End If

            '################################################################################
            'GET UMKREISE
            '################################################################################
            Dim frmStatus As StatusForm1
            Try
                ' The status form drives the search: runUmkreisSuche_Start is its StartEvent and
                ' Cancel its CancelEvent, and runUmkreisSuche_Start needs this form as its sender
                ' to update labels and the progress bar.
                frmStatus = New StatusForm1()
                frmStatus.lblTitle.Text = MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.UmkreisSuche)
                frmStatus.lblInfo1.Text = String.Empty
                frmStatus.lblInfo2.Text = String.Empty
                frmStatus.picIcon.Image = ResUmkreisSuche.Logo32_UmkreisSuche
                frmStatus.StartEvent = AddressOf runUmkreisSuche_Start
                frmStatus.CancelEvent = AddressOf Cancel
                ' Reset before showing, because a cancel left over from an earlier run would
                ' otherwise end the new loop at its first ZIP.
                m_Cancel = False

                ' The form is owned by the main window while ShowDialog blocks here until it
                ' closes; only after that is it detached and disposed.
                CType(m_oActApp, Form).AddOwnedForm(frmStatus)

                frmStatus.ShowDialog(m_oActApp)
                CType(m_oActApp, Form).RemoveOwnedForm(frmStatus)
                frmStatus.Dispose()

            Catch ex As Exception
                ' Only failures while building or showing the status form land here;
                ' runUmkreisSuche_Start wraps its whole body in its own Try.
                SetError(ex, _
                         ResUmkreisSuche.ErrWhileCreatingUmkreisSucheStatusWindow, _
                         MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.UmkreisSuche))
            End Try

        End Sub

        ''' <summary>
        ''' Cancel handler for the status form; it only raises the flag, so the search stops at the
        ''' next check inside the ZIP loop and never in the middle of a lookup.
        ''' </summary>
        Public Sub Cancel(ByVal sender As Object, ByVal e As EventArgs)
            m_Cancel = True
        End Sub

        ''' <summary>
        ''' Search handler called by the status form. Steps in order: resolve the country code,
        ''' normalise the ZIP, get start coordinates, build the box, fetch ZIPs in it, resolve both
        ''' fields to criteria columns, query records per ZIP while collecting unique IDs, then load
        ''' those IDs as the current list. Exceptions not caught by an inner Try are shown through
        ''' MSGlobal.ErrorMsgBox instead of being recorded with SetError.
        ''' </summary>
        Public Sub runUmkreisSuche_Start(ByVal sender As Object, ByVal e As EventArgs)
            Try
                Dim oFilterCriteria() As Act.Framework.Lookups.Criteria
                Dim dDistance As Double
                Dim iZIPCount As Integer

                Dim oCompanyList As Act.Framework.Companies.CompanyList
                Dim oCompanyLookup As Act.Framework.Lookups.CompanyLookup
                Dim oContactLookup As Act.Framework.Lookups.ContactLookup
                Dim oContactList As Act.Framework.Contacts.ContactList
                Dim oCountryNameList As List(Of String)
                Dim oFilterCriteriaColumn As Act.Framework.Lookups.CriteriaColumn
                Dim oFilterCriteriaColumn_Country As Act.Framework.Lookups.CriteriaColumn
                Dim oFilterField_City As DalraRel.SybeVel6.Plugin.Fields.ActField
                Dim oFilterField_Country As DalraRel.SybeVel6.Plugin.Fields.ActField
                Dim oFilterList As List(Of Act.Framework.Lookups.Criteria)
                Dim oGroupLookup As Act.Framework.Lookups.GroupLookup
                Dim oGroupList As Act.Framework.Groups.GroupList
                Dim oIDList As List(Of Guid)
                Dim oOpportunityLookup As Act.Framework.Lookups.OpportunityLookup
                Dim oOpportunityList As Act.Framework.Opportunities.OpportunityList
                Dim oFormStatus As StatusForm1
                Dim sCityValue As String
                Dim sCountryName As String
                Dim sModuleDisplayName As String = MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.UmkreisSuche)
                Dim sStatus1 As String
                Dim iCountryCode As Integer
                ' Filled by TryGetZIPCountryList; each item supplies a ZIP and its own country
                ' code.
                Dim oZIPList As List(Of MSGeoDatItem) = Nothing
                Dim lMinLatitude_D As Double
                Dim lminLongitude_D As Double
                Dim lmaxLatitude_D As Double
                Dim lmaxLongitude_D As Double
                Dim lStartLatitude_D As Double
                Dim lStartLongitude_D As Double

                '################################################################################
                'INIT
                '################################################################################
                oFilterField_City = Nothing
                oFilterField_Country = Nothing

                'GET STATUS FORM
                oFormStatus = TryCast(sender, StatusForm1)
                ' Without the status form there is nowhere to report progress, so the search does
                ' not start; the marquee style shows activity without a known total.
                If oFormStatus Is Nothing Then
                    SetError(ResUmkreisSuche.ErrCouldNotCreateStatusWindows)
                    Exit Sub
                Else
                    oFormStatus.progressBar1.Style = ProgressBarStyle.Marquee
                End If

                'INIT MSGEODAT
                If m_oMSGeoDat Is Nothing Then
                    m_oMSGeoDat = New MSGeoDatManager(m_oActApp)
                End If
                ' The country list is initialised here independently of runUmkreisSuche before the
                ' start country name is resolved.
                If m_oMSGeoDat.TryInitCountryList = False Then
                    SetError(m_oMSGeoDat, ResUmkreisSuche.ErrCouldNotCreateMSGeoDatCountryList)
                    Exit Sub
                End If
                ' -1 means the country name from the dialog is not known to the geo data; the
                ' error names that country.
                iCountryCode = m_oMSGeoDat.GetCountryCodeFromCountry(m_sStartCountry)
                If iCountryCode = -1 Then
                    SetError(m_oMSGeoDat, _
                             ResUmkreisSuche.ErrCouldNotFindCountryCodeForCountryX, _
                             m_sStartCountry)
                    Exit Sub
                End If

                '################################################################################
                'CORRECT FORMATS
                '################################################################################
                Select Case iCountryCode
                    ' The start ZIP is reduced by a country-specific rule before the coordinate
                    ' lookup; the Format functions below give examples. Any other country code
                    ' only loses surrounding blanks. The result overwrites m_sStartZIP, so it also
                    ' appears in the final status message.
                    Case 44
                        'ENGLAND
                        m_sStartZIP = FormatEnglishZIPCode(m_sStartZIP)
                    Case 352
                        'LUXEMBOURG
                        m_sStartZIP = FormatLuxembourgZIPCode(m_sStartZIP)
                    Case 351
                        'PORTUGAL
                        m_sStartZIP = FormatPortugalZIPCode(m_sStartZIP)
                    Case 31
                        'NETHERLANDS
                        m_sStartZIP = FormatNetherlandZIPCode(m_sStartZIP)
                    Case Else
                        'Default
                        m_sStartZIP = m_sStartZIP.Trim
                End Select

                '###################################################
                'GET COORDINATES STARTING LOCATION
                '###################################################
                If m_oMSGeoDat.TryGetCoordinates(m_sStartZIP, iCountryCode, lStartLatitude_D, lStartLongitude_D) = False Then
                    ' A ZIP without coordinates ends the search before any record lookup is made.
                    SetError(m_oMSGeoDat, ResUmkreisSuche.ErrWhileValidatingStartLocation)
                    Exit Sub
                End If

                '################################################################################
                'GET UMKREIS: Read all ZIP codes in the area including the starting ZIP code
                '################################################################################
                'Get values
                dDistance = m_dDistance
                ' dDistance is a copy of m_dDistance, and TryCalculateAreaCoordinates takes it
                ' ByVal, so its conversion to metres does not change the kilometre value later
                ' shown in the group, company and opportunity messages. The box routine records
                ' its own error, so none is set here.
                If TryCalculateAreaCoordinates(lStartLatitude_D, lStartLongitude_D, dDistance, _
                                               lminLongitude_D, lmaxLongitude_D, lMinLatitude_D, lmaxLatitude_D) = False Then
                    Exit Sub
                End If

                ' Fetches every ZIP and country code inside the box. The loop below searches all
                ' of them with no further distance check, so the matched area is the rectangle
                ' itself rather than a circle.
                If m_oMSGeoDat.TryGetZIPCountryList(lminLongitude_D, lmaxLongitude_D, _
                                                    lMinLatitude_D, lmaxLatitude_D, oZIPList) = False Then
                    SetError(m_oMSGeoDat, ResUmkreisSuche.ErrWhileGettingZIPsInTheSearchArea)
                    Exit Sub
                End If

                '################################################################################
                'FILTER - VARIABLES
                '################################################################################
                'CHECK FIELDS
                sStatus1 = String.Empty
                iZIPCount = 0

                'SUCH FELD ZIP
                If TryGetField(m_sFieldZIP, oFilterField_City) = False Then Exit Sub

                'EXISTIERT FELD ZIP?
                If oFilterField_City.Descriptor Is Nothing Then
                    ' oFilterField_City holds the ZIP field; a field without a Descriptor counts
                    ' as not found even when TryGetField reported no error.
                    SetError(ResUmkreisSuche.ErrCouldNotFindACTField, _
                             m_sFieldZIP)
                    Exit Sub
                Else
                    'GET CRITERIACOLUMN DER FELDPREFERENCE
                    oFilterCriteriaColumn = CType(oFilterField_City, DalraRel.SybeVel6.Plugin.Fields.ActField).getCriteriaColumn()
                End If

                'SUCH FELD COUNTRY
                If TryGetField(m_sFieldCountry, oFilterField_Country) = False Then Exit Sub

                'EXISTIERT FELD COUNTRY?
                If oFilterField_Country.Descriptor Is Nothing Then
                    ' The country field gets the same check; its criteria column carries the
                    ' country conditions of every lookup.
                    SetError(ResUmkreisSuche.ErrCouldNotFindACTField, _
                             m_sFieldCountry)
                    Exit Sub
                Else
                    'GET CRITERIACOLUMN DER FELDPREFERENCE
                    oFilterCriteriaColumn_Country = CType(oFilterField_Country, DalraRel.SybeVel6.Plugin.Fields.ActField).getCriteriaColumn()
                End If

                '################################################################################
                'FILTER - LOOP THROUGH ALL ZIPCODES
                '################################################################################
                'Create list
                oIDList = New List(Of Guid)
                ' IDs from every ZIP accumulate in oIDList without duplicates; with no ZIPs in the
                ' box the loop does not run and the display step gets an empty ID array.
                iZIPCount = oZIPList.Count

                'LOOP ZIPs
                For i = 0 To iZIPCount - 1
                    'Get values
                    sCityValue = oZIPList(i).ZIP
                    ' Each item has its own country code, so a box that crosses a border searches
                    ' every ZIP with its own country's names; from here on iCountryCode no longer
                    ' holds the start country.
                    iCountryCode = oZIPList(i).CountryCode

                    'GET COUNTRY NAMES
                    oCountryNameList = m_oMSGeoDat.GetCountryNames(iCountryCode, GetCurrentUICulture())
                    ' Names in the UI language are joined with ", " for the status text and error
                    ' messages only, e.g. names A and B give "A, B".
                    If oCountryNameList.Count = 0 Then
                        SetError(ResUmkreisSuche.ErrCouldNotFindCountryNamesForCountryCodeX, _
                                 iCountryCode)
                        Exit Sub
                    End If

                    'Create text of country names
                    sCountryName = String.Empty
                    For a = 0 To oCountryNameList.Count - 1
                        If a > 0 Then
                            sCountryName = sCountryName & ", "
                        End If
                        sCountryName = sCountryName & oCountryNameList(a)
                    Next

                    'GET COUNTRY NAMES
                    oCountryNameList = m_oMSGeoDat.GetCountryNames(iCountryCode)
                    ' The second call, without a culture, gives the names used in the criteria;
                    ' the country field must equal one of them. Only this list, not the joined
                    ' display text, goes into the lookup.
                    If oCountryNameList.Count = 0 Then
                        SetError(ResUmkreisSuche.ErrCouldNotFindCountryNamesForCountryCodeX, iCountryCode)
                        Exit Sub
                    End If

                    sStatus1 = String.Format("{0}. {1} {2} ", i, sCityValue, sCountryName) & vbNewLine

                    'Update Form
                    oFormStatus.lblInfo1.Text = String.Format(ResUmkreisSuche.TxtValidatingZIPCode, sCityValue) & vbNewLine & _
                                                String.Format(ResUmkreisSuche.TxtInTheCountry, sCountryName)

                    ' Shows how many unique IDs have been collected before this ZIP is searched.
                    oFormStatus.lblInfo2.Text = String.Format(ResUmkreisSuche.TxtFoundUntilNow, ActGlobal.getRegionName(m_oActRegion, True), oIDList.Count)

                    ' The loop runs on the UI thread, so DoEvents lets the status form repaint and
                    ' handle a cancel click before the flag is checked. Cancelling exits before
                    ' the display step, so the IDs collected so far are not shown.
                    System.Windows.Forms.Application.DoEvents()
                    System.Windows.Forms.Application.DoEvents()

                    'Check cancel status
                    If m_Cancel Then Exit Sub

                    'CREATE FILTER CRITERIA
                    Try

                        ' The first criterion is ZIP field Equals the ZIP. One country name adds a
                        ' single And condition. With several names the first gets Or with the
                        ' integer pair 1,0, the last And with 0,1, and any between Or with 0,0;
                        ' three names A, B, C give Or(1,0)=A, Or(0,0)=B, And(0,1)=C.
                        oFilterList = New List(Of Act.Framework.Lookups.Criteria)
                        'Add zipcode criteria
                        oFilterList.Add(New Act.Framework.Lookups.Criteria(Act.Framework.Lookups.LogicalOperator.None, _
                                                                           0, _
                                                                           0, _
                                                                           oFilterCriteriaColumn, _
                                                                           Act.Framework.Lookups.OperatorEnum.Equals, _
                                                                           sCityValue))
                        'Add country criteria
                        If oCountryNameList.Count = 1 Then
                            'ONE COUNTRY NAME
                            oFilterList.Add(New Act.Framework.Lookups.Criteria(Act.Framework.Lookups.LogicalOperator.[And], _
                                                                               0, _
                                                                               0, _
                                                                               oFilterCriteriaColumn_Country, _
                                                                               Act.Framework.Lookups.OperatorEnum.Equals, _
                                                                               oCountryNameList(0)))
                        Else
                            'MULTIPLE COUNTRY NAMES
                            For y = 0 To oCountryNameList.Count - 1
                                ' Case 0 is tested before Count - 1; both match only for a single
                                ' name, which the If above handles, so with two names y=0 takes
                                ' Case 0 and y=1 takes Count - 1.
                                Select Case y
                                    Case 0
                                        '1. Country name
                                        ' if name country name = Vereinigtes Königreich, Großbritannien und Nordirland ' Das ist kompliziert wegen der Klammer
                                        oFilterList.Add(New Act.Framework.Lookups.Criteria(Act.Framework.Lookups.LogicalOperator.Or, _
                                                                                           1, _
                                                                                           0, _
                                                                                           oFilterCriteriaColumn_Country, _
                                                                                           Act.Framework.Lookups.OperatorEnum.Equals, _
                                                                                           oCountryNameList(y)))
                                    Case oCountryNameList.Count - 1
                                        'Ende
                                        oFilterList.Add(New Act.Framework.Lookups.Criteria(Act.Framework.Lookups.LogicalOperator.[And], _
                                                                                           0, _
                                                                                           1, _
                                                                                           oFilterCriteriaColumn_Country, _
                                                                                           Act.Framework.Lookups.OperatorEnum.Equals, _
                                                                                           oCountryNameList(y)))
                                    Case Else
                                        'weitere country names
                                        oFilterList.Add(New Act.Framework.Lookups.Criteria(Act.Framework.Lookups.LogicalOperator.Or, _
                                                                                           0, _
                                                                                           0, _
                                                                                           oFilterCriteriaColumn_Country, _
                                                                                           Act.Framework.Lookups.OperatorEnum.Equals, _
                                                                                           oCountryNameList(y)))
                                End Select
                            Next
                        End If

                        ' The lookup calls below take the criteria as an array.
                        oFilterCriteria = oFilterList.ToArray

                    Catch ex As Exception
                        SetError(ex, ResUmkreisSuche.ErrWhileCreatingFilterCriteria)
                        Exit Sub
                    End Try

                    ' The same criteria run against the record type of m_oActRegion; a region
                    ' outside the four cases searches nothing and adds no IDs.
                    Select Case m_oActRegion
                        Case ActGlobal.ActRegion.Contact

                            'SUCHE KONTAKTE
                            Try
                                ' For contacts the two extra Boolean arguments are passed as True,
                                ' and GetContacts(Nothing) returns the matches. A failure names
                                ' the ZIP and the joined country names in the error.
                                oContactLookup = m_oActApp.ActFramework.Lookups.LookupContactsReplace(oFilterCriteria, True, True)
                                oContactList = oContactLookup.GetContacts(Nothing)
                            Catch ex As Exception
                                SetError(ex, _
                                         ResUmkreisSuche.ErrWhileSearchingContactsWithZipCodeAndCountry, _
                                         sCityValue, _
                                         sCountryName)
                                Exit Sub
                            End Try

                            'Copy IDs
                            If TryCopyIDsInGUIDList(oContactList, oIDList) = False Then Exit Sub

                        Case ActGlobal.ActRegion.Group

                            'SUCHE GRUPPEN
                            Try
                                ' Groups, companies and opportunities follow the same pattern with
                                ' their own lookup and list types.
                                oGroupLookup = m_oActApp.ActFramework.Lookups.LookupGroupsReplace(oFilterCriteria)
                                oGroupList = oGroupLookup.GetGroups(Nothing)
                            Catch ex As Exception
                                SetError(ex, _
                                         ResUmkreisSuche.ErrWhileSearchingGroupsWithZipCodeAndCountry, _
                                         sCityValue, sCountryName)
                                Exit Sub
                            End Try

                            'Copy IDs
                            If TryCopyIDsInGUIDList(oGroupList, oIDList) = False Then Exit Sub

                        Case ActGlobal.ActRegion.Company

                            'SUCHE FIRMEN
                            Try
                                oCompanyLookup = m_oActApp.ActFramework.Lookups.LookupCompaniesReplace(oFilterCriteria)
                                oCompanyList = oCompanyLookup.GetCompanies(Nothing)
                            Catch ex As Exception
                                SetError(ex, _
                                         ResUmkreisSuche.ErrWhileSearchingCompaniesWithZipCodeAndCountry, _
                                         sCityValue, sCountryName)
                                Exit Sub
                            End Try

                            'Copy IDs
                            If TryCopyIDsInGUIDList(oCompanyList, oIDList) = False Then Exit Sub

                        Case ActGlobal.ActRegion.Opportunity

                            'SUCHE OPPORTUNITIES
                            Try
                                oOpportunityLookup = m_oActApp.ActFramework.Lookups.LookupOpportunitiesReplace(oFilterCriteria)
                                oOpportunityList = oOpportunityLookup.GetOpportunities(Nothing)
                            Catch ex As Exception
                                SetError(ex, _
                                         ResUmkreisSuche.ErrWhileSearchingOpportunitiesWithZipCodeAndCountry, _
                                         sCityValue, sCountryName)
                                Exit Sub
                            End Try

                            'Copy IDs
                            If TryCopyIDsInGUIDList(oOpportunityList, oIDList) = False Then Exit Sub

                        Case Else

                    End Select
                Next

                '################################################################################
                'FILTER - ADD IDS to ACT
                '################################################################################
                Select Case m_oActRegion
                    ' IDs are loaded in the sort order of the list currently shown, or with no
                    ' sort criteria if none is set. A Nothing or empty result only produces the
                    ' blinking "found no" status message.
                    Case ActGlobal.ActRegion.Contact

                        'Display contacts
                        Try
                            If m_oActApp.ApplicationState.CurrentContactList Is Nothing = True Then
                                oContactList = m_oActApp.ActFramework.Contacts.GetContactsByID(Nothing, oIDList.ToArray)
                            Else
                                oContactList = m_oActApp.ActFramework.Contacts.GetContactsByID(m_oActApp.ApplicationState.CurrentContactList.SortCriteria, oIDList.ToArray)
                            End If
                            If oContactList Is Nothing OrElse oContactList.Count = 0 Then
                                ' Contact messages pass m_dDistance while the other regions pass
                                ' dDistance; both hold the same kilometre value.
                                PrintStatus(ResUmkreisSuche.MsgFoundNoContacstInTheAreaOfZIPCode, m_dDistance, m_sStartZIP)
                            Else
                                ' Contacts become current through TrySetCurrentContactList, whose
                                ' Boolean result is not checked here; the other regions assign
                                ' their current-list property directly.
                                TrySetCurrentContactList(oContactList, Nothing)
                                ' The list view is only opened when more than one record was
                                ' found.
                                If oContactList.Count > 1 Then
                                    m_oActApp.UIContactManager.ShowListView()
                                End If
                                PrintStatus(ResUmkreisSuche.MsgFoundContactsInTheAreaOfZIPCode, oContactList.Count, m_dDistance, m_sStartZIP)
                            End If
                        Catch ex As Exception
                            SetError(ex, _
                                     ResUmkreisSuche.ErrWhileDisplayingContacts)
                        End Try

                    Case ActGlobal.ActRegion.Group

                        'Display groups
                        Try
                            If m_oActApp.ApplicationState.CurrentGroupList Is Nothing = True Then
                                oGroupList = m_oActApp.ActFramework.Groups.GetGroupsByID(Nothing, oIDList.ToArray)
                            Else
                                oGroupList = m_oActApp.ActFramework.Groups.GetGroupsByID(m_oActApp.ApplicationState.CurrentGroupList.SortCriteria, oIDList.ToArray)
                            End If
                            If oGroupList Is Nothing OrElse oGroupList.Count = 0 Then
                                PrintStatus(ResUmkreisSuche.MsgFoundNoGroupsInTheAreaOfZIPCode, dDistance, m_sStartZIP)
                            Else
                                ' Groups, companies and opportunities become current by assigning
                                ' the application state's list property.
                                m_oActApp.ApplicationState.CurrentGroupList = oGroupList
                                If oGroupList.Count > 1 Then
                                    m_oActApp.UIGroupManager.ShowListView()
                                End If
                                PrintStatus(ResUmkreisSuche.MsgFoundGroupsInTheAreaOfZIPCode, oGroupList.Count, dDistance, m_sStartZIP)
                            End If
                        Catch ex As Exception
                            SetError(ex, _
                                     ResUmkreisSuche.ErrWhileDisplayingGroups)
                        End Try


                    Case ActGlobal.ActRegion.Company

                        'Display companies
                        Try
                            If m_oActApp.ApplicationState.CurrentCompanyList Is Nothing = True Then
                                oCompanyList = m_oActApp.ActFramework.Companies.GetCompaniesByID(Nothing, oIDList.ToArray)
                            Else
                                oCompanyList = m_oActApp.ActFramework.Companies.GetCompaniesByID(m_oActApp.ApplicationState.CurrentCompanyList.SortCriteria, oIDList.ToArray)
                            End If
                            If oCompanyList Is Nothing OrElse oCompanyList.Count = 0 Then
                                PrintStatus(ResUmkreisSuche.MsgFoundNoCompaniesInTheAreaOfZIPCode, dDistance, m_sStartZIP)
                            Else
                                m_oActApp.ApplicationState.CurrentCompanyList = oCompanyList
                                If oCompanyList.Count > 1 Then
                                    m_oActApp.UICompanyManager.ShowListView()
                                End If
                                PrintStatus(ResUmkreisSuche.MsgFoundCompaniesInTheAreaOfZIPCode, oCompanyList.Count, dDistance, m_sStartZIP)
                            End If
                        Catch ex As Exception
                            SetError(ex, _
                                     ResUmkreisSuche.ErrWhileDisplayingCompanies)
                        End Try

                    Case ActGlobal.ActRegion.Opportunity

                        'Display opportunities
                        Try
                            If m_oActApp.ApplicationState.CurrentOpportunities Is Nothing = True Then
                                oOpportunityList = m_oActApp.ActFramework.Opportunities.GetOpportunitiesByID(Nothing, oIDList.ToArray)
                            Else
                                oOpportunityList = m_oActApp.ActFramework.Opportunities.GetOpportunitiesByID(m_oActApp.ApplicationState.CurrentOpportunities.SortCriteria, oIDList.ToArray)
                            End If
                            If oOpportunityList Is Nothing OrElse oOpportunityList.Count = 0 Then
                                PrintStatus(ResUmkreisSuche.MsgFoundNoOpportunitiesInTheAreaOfZIPCode, dDistance, m_sStartZIP)
                            Else
                                m_oActApp.ApplicationState.CurrentOpportunities = oOpportunityList
                                If oOpportunityList.Count > 1 Then
                                    m_oActApp.UIOpportunityManager.ShowListView()
                                End If
                                PrintStatus(ResUmkreisSuche.MsgFoundOpportunitiesInTheAreaOfZIPCode, oOpportunityList.Count, dDistance, m_sStartZIP)
                            End If
                        Catch ex As Exception
                            SetError(ex, _
                                     ResUmkreisSuche.ErrWhileDisplayingOpportunities)
                        End Try

                    Case Else

                End Select


            Catch ex As Exception
                ' Catches anything the inner Try blocks do not, for example a Substring failure in
                ' ZIP formatting, and shows it in a message box.
                MSGlobal.ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Formats Message with Args through String.Format and blinks it in status bar panel 1, the
        ''' second panel: shown four times with three clears between, ending visible. The Sleep
        ''' calls block the UI thread for 1300 ms in total; DoEvents lets each change paint before
        ''' the pause. A placeholder index beyond the number of Args makes String.Format throw.
        ''' </summary>
        Private Sub PrintStatus(ByVal Message As String, _
                                ByVal ParamArray Args() As Object)
            Dim sMessage As String = String.Format(Message, Args)
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Application.DoEvents()
            m_oActApp.StatusBar.Panels(1).Text = sMessage
            System.Windows.Forms.Application.DoEvents()
            System.Threading.Thread.Sleep(300)
            m_oActApp.StatusBar.Panels(1).Text = String.Empty
            System.Windows.Forms.Application.DoEvents()
            System.Threading.Thread.Sleep(200)
            m_oActApp.StatusBar.Panels(1).Text = sMessage
            System.Windows.Forms.Application.DoEvents()
            System.Threading.Thread.Sleep(200)
            m_oActApp.StatusBar.Panels(1).Text = String.Empty
            System.Windows.Forms.Application.DoEvents()
            System.Threading.Thread.Sleep(200)
            m_oActApp.StatusBar.Panels(1).Text = sMessage
            System.Windows.Forms.Application.DoEvents()
            System.Threading.Thread.Sleep(200)
            m_oActApp.StatusBar.Panels(1).Text = String.Empty
            System.Windows.Forms.Application.DoEvents()
            System.Threading.Thread.Sleep(200)
            m_oActApp.StatusBar.Panels(1).Text = sMessage
            System.Windows.Forms.Application.DoEvents()
        End Sub

        ''' <summary>
        ''' Builds a latitude/longitude rectangle around the start point from a radius in kilometres
        ''' on a sphere of 6378137 m, with outputs in degrees. The latitude offset is
        ''' distance/radius; the longitude offset is also divided by cos(latitude). Example: 10 km
        ''' gives 10000/6378137 ≈ 0.0015679 rad ≈ 0.0898° of latitude; at 60° latitude cos is 0.5,
        ''' so the longitude offset doubles to about 0.1797°.
        ''' </summary>
        Private Function TryCalculateAreaCoordinates(ByVal dStartLatitudeD As Double, _
                                                     ByVal dStartLongitudeD As Double, _
                                                     ByVal dDistance As Double, _
                                                     ByRef dMinLatitudeD As Double, _
                                                     ByRef dMaxLatitudeD As Double, _
                                                     ByRef dMinLongitudeD As Double, _
                                                     ByRef dMaxLongitudeD As Double) As Boolean
            ' Equatorial radius of the WGS 84 ellipsoid in metres, used here as the radius of a
            ' sphere.
            Dim dEarthRadius As Double = 6378137
            Dim maxLat As Double
            Dim minLat As Double
            Dim tmpMinLon As Double
            Dim tmpMaxLon As Double
            Dim dStartLatitudeR As Double
            Dim dStartLongitudeR As Double

            TryCalculateAreaCoordinates = False

            Try
                ' dStartLongitudeR holds the start longitude in radians and dStartLatitudeR the start
                ' latitude in radians. The formulas below depend on that pairing.
                dStartLongitudeR = dStartLongitudeD * Math.PI / 180

                dStartLatitudeR = dStartLatitudeD * Math.PI / 180

                ' The radius arrives in kilometres, while the division by the earth radius needs
                ' metres.
                dDistance = dDistance * 1000

                ' Bounds are not clamped or wrapped: toward the poles cos approaches zero and the
                ' longitude span grows very large, and near ±180° longitude the bounds pass that
                ' limit. Double division does not throw, so the Catch never sees these cases.
                tmpMinLon = dStartLongitudeR - dDistance / (dEarthRadius * Math.Cos(dStartLatitudeR))
                tmpMaxLon = dStartLongitudeR + dDistance / (dEarthRadius * Math.Cos(dStartLatitudeR))

                minLat = dStartLatitudeR - dDistance / dEarthRadius
                maxLat = dStartLatitudeR + dDistance / dEarthRadius

                dMinLongitudeD = tmpMinLon * 180 / Math.PI
                dMaxLongitudeD = tmpMaxLon * 180 / Math.PI
                dMinLatitudeD = minLat * 180 / Math.PI
                dMaxLatitudeD = maxLat * 180 / Math.PI

            Catch ex As Exception
                SetError(ex, ResUmkreisSuche.ErrWhileCalculatingAreaCoordinates)
                Exit Function
            End Try

            TryCalculateAreaCoordinates = True
        End Function

        ''' <summary>
        ''' Returns True only with a non-Nothing entity from the detail view matching m_oActRegion;
        ''' for example region Group while the contact detail view is open gives the
        ''' group-detail-view message and False. An unknown region fails with the configuration
        ''' message. The entity reaches the caller through the ByRef parameter.
        ''' </summary>
        Private Function TryGetCurrentEntity(ByRef currentEntity As Act.Framework.MutableEntities.MutableEntity) As Boolean
            TryGetCurrentEntity = False

            'PRÜFE: BEFINDEN WIR UNS IN DER RICHTIGEN REGION?
            Select Case m_oActRegion
                Case ActGlobal.ActRegion.Contact
                    If ActGlobal.getCurrentActView(m_oActApp) = ActGlobal.ActView.ContactDetailView Then
                        'Get current entity
                        currentEntity = m_oActApp.ApplicationState.CurrentContact
                    Else
                        SetError(ResUmkreisSuche.MsgRunThisUmkreisSucheInContactDetailView, _
                                 MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.UmkreisSuche))
                        Exit Function
                    End If
                Case ActGlobal.ActRegion.Group
                    If ActGlobal.getCurrentActView(m_oActApp) = ActGlobal.ActView.GroupDetailView Then
                        'Get current entity
                        currentEntity = m_oActApp.ApplicationState.CurrentGroup
                    Else
                        SetError(ResUmkreisSuche.MsgRunThisUmkreisSucheInGroupDetailView, _
                                 MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.UmkreisSuche))
                        Exit Function
                    End If
                Case ActGlobal.ActRegion.Company
                    If ActGlobal.getCurrentActView(m_oActApp) = ActGlobal.ActView.CompanyDetailView Then
                        'Get current entity
                        currentEntity = m_oActApp.ApplicationState.CurrentCompany
                    Else
                        SetError(ResUmkreisSuche.MsgRunThisUmkreisSucheInCompanyDetailView, _
                                 MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.UmkreisSuche))
                        Exit Function
                    End If
                Case ActGlobal.ActRegion.Opportunity
                    If ActGlobal.getCurrentActView(m_oActApp) = ActGlobal.ActView.OpportunityDetailView Then
                        'Get current entity
                        currentEntity = m_oActApp.ApplicationState.CurrentOpportunity
                    Else
                        SetError(ResUmkreisSuche.MsgRunThisUmkreisSucheInOpportunityDetailView, _
                                 MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.UmkreisSuche))
                        Exit Function
                    End If
                Case Else
                    SetError(ResUmkreisSuche.MsgUnknownViewPleaseCheckConfiguration, _
                             MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.UmkreisSuche))
                    Exit Function
            End Select

            If currentEntity Is Nothing Then
                SetError(ResUmkreisSuche.ErrCouldNotGetCurrentEntity)
            Else
                Return True
            End If

        End Function

        ''' <summary>
        ''' Reads FieldName from Entity as text through an ActField resolved in m_oActRegion. A
        ''' Nothing value becomes an empty string, so the result is False only when the field cannot
        ''' be loaded, never because the record has no value.
        ''' </summary>
        Private Function TryGetFieldValue(ByVal Entity As Act.Framework.MutableEntities.MutableEntity, _
                                          ByVal FieldName As String, _
                                          ByRef Value As String) As Boolean
            'Create return variable
            Dim Field As DalraRel.SybeVel6.Plugin.Fields.ActField = Nothing
            Dim vValue As Object
            TryGetFieldValue = False

            'GET FIELD
            If TryGetField(FieldName, Field) = False Then Exit Function

            'GET FIELD VALUE
            vValue = Field.getValue(Entity)
            If vValue Is Nothing Then
                Value = String.Empty
            Else
                Value = vValue.ToString
            End If

            Return True
        End Function

        ''' <summary>
        ''' Creates a fresh ActField on each call and loads it by name within m_oActRegion. An error
        ''' held by the field's own ErrorManager is copied into this object's error state and gives
        ''' False. Field is assigned even on failure, and a True result can still come with a
        ''' Nothing Descriptor, which runUmkreisSuche_Start checks separately.
        ''' </summary>
        Private Function TryGetField(ByVal FieldName As String, _
                                     ByRef Field As DalraRel.SybeVel6.Plugin.Fields.ActField) As Boolean
            TryGetField = False
            Field = New DalraRel.SybeVel6.Plugin.Fields.ActField(m_oActApp.ActFramework)
            Field.loadFieldByName(m_oActRegion, FieldName)

            If Field.ErrorManager.HasAnError = True Then
                SetError(Field.ErrorManager.ErrorMessage)
            Else
                Return True
            End If
        End Function

        '#################################################################################
        'GUID LISTE ERSTELLEN
        '#################################################################################
        Private Function TryCopyIDsInGUIDList(ByVal oEntityList As Act.Framework.MutableEntities.MutableEntityList, _
                                              ByRef oGUIDList As List(Of Guid)) As Boolean
            ' Appends the IDs of oEntityList to oGUIDList, so a record matched for several ZIPs is
            ' listed once. A Nothing list is accepted and adds nothing. Contains scans the list,
            ' so the cost grows with the number of IDs gathered. On an exception the error names
            ' the list type and False is returned; IDs added before the failure stay in oGUIDList.
            TryCopyIDsInGUIDList = False
            If oEntityList Is Nothing = False Then
                Try
                    Dim count As Integer = oEntityList.Count
                    If count > 0 Then
                        For a = 0 To count - 1
                            ' A duplicate is not added; this branch only pumps pending window
                            ' messages.
                            If oGUIDList.Contains(oEntityList.GetEntity(a).ID) = True Then
                                System.Windows.Forms.Application.DoEvents()
                            Else
                                oGUIDList.Add(oEntityList.GetEntity(a).ID)
                            End If
                        Next
                    End If
                Catch ex As Exception
                    SetError(ex, _
                             ResUmkreisSuche.ErrWhileGettingGUIDSFromEntityList, _
                             oEntityList.GetType.ToString)
                    Exit Function
                End Try
            End If
            Return True
        End Function

#Region "format zip codes"
        ''' <summary>
        ''' check and format UK zip code e.g. EC1A 1BB, SW14 1LG
        ''' </summary>
        Private Function FormatEnglishZIPCode(ByVal sZIP As String) As String
            'CHECK
            If String.IsNullOrEmpty(sZIP) = True Then
                ' In this and the three functions below, Nothing, empty and (after Trim) blank
                ' input return an empty string, so the coordinate lookup receives an empty ZIP
                ' rather than an exception.
                Return String.Empty
            End If

            'TRIM
            sZIP = sZIP.Trim
            If sZIP.Length = 0 Then
                Return String.Empty
            End If

            'CHECK AND FIX UK FORMAT:
            'EC1A 1BB
            'SW14 1LG
            'CT53 5QD
            'CT4 5FS
            'DL1 9AF
            'PE1 0TT
            'XY1 2KL
            Dim sPart As String()
            ' Splits on blanks, dropping empty parts: the first part is kept whole, then one blank
            ' and only the first character of the second part; further parts are dropped. "SW14
            ' 1LG" gives "SW14 1", " EC1A  1BB " gives "EC1A 1", and "EC1A1BB" without a blank
            ' comes back unchanged. Letter case is not changed.
            sPart = sZIP.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            sZIP = String.Empty
            For i = 0 To sPart.Length - 1
                Select Case i
                    Case 0
                        sZIP = sPart(i)
                    Case 1
                        sZIP &= " " & sPart(i).Substring(0, 1)

                End Select
            Next

            Return sZIP
        End Function

        ''' <summary>
        ''' check and format Luxembourg zip code
        ''' </summary>
        Private Function FormatLuxembourgZIPCode(ByVal sZIP As String) As String
            'CHECK
            If String.IsNullOrEmpty(sZIP) = True Then
                Return String.Empty
            End If

            'TRIM
            sZIP = sZIP.Trim
            ' After trimming only the first three characters remain, e.g. "1234" becomes "123" and
            ' "L-1234" becomes "L-1"; a trimmed value shorter than three characters makes
            ' Substring throw ArgumentOutOfRangeException, which reaches the outer Catch of
            ' runUmkreisSuche_Start.
            If sZIP.Length = 0 Then
                Return String.Empty
            End If

            'CHECK AND FIX FORMAT
            sZIP = sZIP.Substring(0, 3)

            Return sZIP
        End Function

        ''' <summary>
        ''' check and format Portugal zip code
        ''' </summary>
        Private Function FormatPortugalZIPCode(ByVal sZIP As String) As String
            'CHECK
            If String.IsNullOrEmpty(sZIP) = True Then
                Return String.Empty
            End If

            'TRIM
            sZIP = sZIP.Trim
            ' Only the first four characters remain, e.g. "1000-001" becomes "1000"; fewer than
            ' four characters make Substring throw in the same way.
            If sZIP.Length = 0 Then
                Return String.Empty
            End If

            'CHECK AND FIX FORMAT
            sZIP = sZIP.Substring(0, 4)

            Return sZIP
        End Function

        ''' <summary>
        ''' check and format Netherlands zip code
        ''' </summary>
        Private Function FormatNetherlandZIPCode(ByVal sZIP As String) As String
            'CHECK
            If String.IsNullOrEmpty(sZIP) = True Then
                Return String.Empty
            End If

            'TRIM
            sZIP = sZIP.Trim
            ' Only the first four characters remain, e.g. "1012 AB" and "1012AB" both become
            ' "1012"; fewer than four characters make Substring throw in the same way.
            If sZIP.Length = 0 Then
                Return String.Empty
            End If

            'CHECK AND FIX FORMAT
            sZIP = sZIP.Substring(0, 4)

            Return sZIP
        End Function
#End Region

        ''' <summary>
        ''' Calls SetCurrentContactList on the application state by name through
        ''' Reflect.InvokeMethod, passing the list and the source, which the only caller sets to
        ''' Nothing. Returns False when there is no application. A Boolean result is passed on; any
        ''' other result, Nothing included, yields True. Only the exception message is recorded.
        ''' </summary>
        Private Function TrySetCurrentContactList(ByVal ContactList As Act.Framework.Contacts.ContactList, _
                                                  ByVal ContactLookup As Act.Framework.Contacts.IContactSource) As Boolean
            Dim oResult As Object = Nothing
            TrySetCurrentContactList = False
            If m_oActApp Is Nothing Then Exit Function
            Try
                oResult = Reflect.InvokeMethod(m_oActApp.ApplicationState, "SetCurrentContactList", New Object() {ContactList, ContactLookup}, True)
            Catch ex As Exception
                SetError(ex.Message)
                TrySetCurrentContactList = False
            End Try

            If TypeOf oResult Is Boolean Then
                TrySetCurrentContactList = CBool(oResult)
            Else
                TrySetCurrentContactList = True
            End If
        End Function

        ''' <summary>
        ''' Maps the UI culture to one of the two language codes passed to the geo data: names
        ''' starting with "en", such as "en-GB" or "en-US", give "en", and every other name, such as
        ''' "fr-FR" or "de-AT", gives "de".
        ''' </summary>
        Private Function GetCurrentUICulture() As String
            Dim sCulture As String = Globalization.CultureInfo.CurrentUICulture.Name
            If sCulture.ToLower.IndexOf("en") = 0 Then
                Return "en"
            Else
                Return "de"
            End If
        End Function

    End Class


End Namespace
