' Runs a radius search around a postal code. It looks up the code's coordinates in a local Jet
' database, computes a latitude/longitude box for the chosen distance, fetches the postal codes
' inside that box, and finds the matching Act contacts, groups or companies. runUmkreisSuche
' stores the region and field names in fields and opens a modal status form whose start event
' calls runUmkreisSuche_Start, which does the work. The form's cancel event calls Cancel, which
' sets a flag the search loop polls. Results replace the host's current contact, group or company
' list, and a summary goes to its status bar.
Imports System.Data.OleDb
Imports System.Globalization
Imports Act.UI
Imports Act.Framework.Contacts
Imports Act.Framework.Groups
Imports Act.Framework.Companies
Imports System.Drawing
Imports DalraRel.SybeVel4.Plugin.ActGlobal
Imports DalraRel.SybeVel4.Plugin.Fields

Namespace UmkreisSuche
    ''' <summary>
    ''' Callers can read ErrorManager after a run, but runUmkreisSuche_Start records an error there
    ''' only when its sender is not a status form; other failures are shown directly in message
    ''' boxes.
    ''' </summary>
    Public Class UmkreisSucheClass
        Implements IHasErrorManager

        ''' <summary>
        ''' Host application that supplies the current view and record, the framework lookups and
        ''' the status bar, and that owns the status form while it is shown.
        ''' </summary>
        Private WithEvents oActApp As ActApplication

#Region " Public Properties "

        ' + Implement IHasErrorManager 
        Public ReadOnly Property ErrorManager() As IErrorManager Implements IHasErrorManager.ErrorManager
            Get
                Return oErrorManager
            End Get
        End Property 'ErrorManager

#End Region 'Public Properties

        ''' <summary>
        ''' Created once in the constructor, with the class's full type name as its context; it
        ''' stays Nothing if that creation throws, because the exception is swallowed.
        ''' </summary>
        Private oErrorManager As IErrorManager

        ''' <summary>
        ''' Region and the two field names of the current run. runUmkreisSuche sets them because
        ''' runUmkreisSuche_Start has the plain EventHandler signature and cannot receive them as
        ''' arguments.
        ''' </summary>
        Private _oActRegion As ActRegion
        Private _sFieldPLZ As String
        Private _sFieldLand As String

#Region "New"
        ''' <summary>
        ''' Only stores the host application and creates the error manager; nothing is queried until
        ''' runUmkreisSuche. Any exception is shown in a message box rather than thrown.
        ''' </summary>
        Public Sub New(ByRef actApp As ActApplication)
            Try
                Me.oActApp = actApp

                'ErrorManager erzeugen falls noch nicht vorhanden
                Try
                    If Me.oErrorManager Is Nothing Then
                        Me.oErrorManager = New ErrorManager("Class: " & Me.GetType().FullName)
                    End If
                Catch exIgnore As Exception
                End Try

            Catch ex As Exception
                MsgBox("Fehler in UmkreisSucheClass.New()" & ControlChars.CrLf & ControlChars.CrLf & ex.ToString)
            End Try

        End Sub
#End Region

        ''' <summary>
        ''' Reset to False before each status dialog, set by Cancel, and checked once per postal
        ''' code in the search loop.
        ''' </summary>
        Private _Cancel As Boolean
        ''' <summary>
        ''' Handler for the status form's cancel event. It only raises the flag, so the search stops
        ''' at the next postal code it checks, not in the middle of an Act lookup.
        ''' </summary>
        Public Sub Cancel(ByVal sender As Object, ByVal e As EventArgs)
            _Cancel = True
        End Sub

#Region "runUmkreisSuche"
        ''' <summary>
        ''' Entry point. Both field names are required, and if either is null or empty a message is
        ''' shown and no dialog opens. The dialog is modal, so this call returns only after the
        ''' status form closes; the form is then detached from the host and disposed.
        ''' </summary>
        Public Sub runUmkreisSuche(ByVal oActRegion As ActRegion, ByVal sFieldPLZ As String, ByVal sFieldLand As String)
            Try
                _oActRegion = oActRegion
                _sFieldPLZ = sFieldPLZ
                _sFieldLand = sFieldLand

                If String.IsNullOrEmpty(_sFieldPLZ) Then
                    MsgBox(ResUmkreisSuche.keinFeldPLZ)
                    Exit Sub
                End If
                If String.IsNullOrEmpty(_sFieldLand) Then
                    MsgBox(ResUmkreisSuche.keinFeldLand)
                    Exit Sub
                End If

                Try
                    Dim frmStatus As New StatusForm1
                    frmStatus.lblTitle.Text = "UmkreisSuche"
                    frmStatus.lblInfo1.Text = String.Empty
                    frmStatus.lblInfo2.Text = String.Empty
                    frmStatus.picIcon.Image = ResUmkreisSuche.Logo32_UmkreisSuche
                    ' The start handler does the search and receives the form as sender, which it
                    ' needs for the progress bar and labels.
                    frmStatus.StartEvent = New System.EventHandler(AddressOf runUmkreisSuche_Start)
                    frmStatus.CancelEvent = New System.EventHandler(AddressOf Cancel)
                    ' Reset here so that a cancel from an earlier run does not end this one at
                    ' once.
                    _Cancel = False
                    ' The host window owns the form only for the duration of the modal dialog.
                    Me.oActApp.AddOwnedForm(frmStatus)
                    frmStatus.ShowDialog(Me.oActApp)
                    Me.oActApp.RemoveOwnedForm(frmStatus)
                    frmStatus.Dispose()
                Catch ex As Exception
                    MsgBox("Fehler beim Anzeigen des Status-Fensters für die UmkreisSuche." & ControlChars.CrLf & ControlChars.CrLf & ex.ToString)
                End Try

            Catch ex As Exception
                MsgBox("Fehler in UmkreisSucheClass.runUmkreisSuche()" & ControlChars.CrLf & ControlChars.CrLf & ex.ToString)
            End Try
        End Sub
#End Region

        ''' <summary>
        ''' Reads defaults from the current record, asks for postal code, country and radius, and
        ''' looks up the centre coordinates. It then queries the postal codes in the surrounding
        ''' box, looks up matching Act records for each and shows them. Exits before the database is
        ''' opened return directly; after it is opened, failures jump to GeoDatenbankSchliessen so
        ''' that the reader and connection get closed.
        ''' </summary>
        Public Sub runUmkreisSuche_Start(ByVal sender As Object, ByVal e As EventArgs)
            Const csMsgBoxTitle As String = "UmkreisSuche"

            Try
                Dim sFoundLaenge As String = String.Empty
                Dim sFoundBreite As String = String.Empty
                Dim sPostleitzahl As String
                Dim sLand As String = String.Empty
                Dim sUmkreis As String = String.Empty
                ' Used in metres: the radius is multiplied by 1000 before it is divided by this
                ' value, so the quotient is an angle in radians.
                Dim dErdradiusKM As Double = 6378137
                ' OleDb placeholders are positional, so the parameters must be added in the order
                ' PLZ, then Land. The entered country is upper-cased on the database side before
                ' the comparison.
                Dim sFromPLZLand As String = "Select Laenge, Breite From PLZGeoDaten Where PLZ=? And Land = UCase(?)"
                ' Filled with String.Format, not parameters. The bounds are numbers, and Jet's Val
                ' turns the stored coordinate text into numbers for the comparison.
                Dim sFromLaengeBreite As String = "Select PLZ, Land From PLZGeoDaten Where Val(Laenge) >= {0} And Val(Laenge) <= {1} And Val(Breite) >= {2} And Val(Breite) <= {3}"
                ' The geodata database is expected in a DalraRel folder under the common program
                ' files folder and is opened with the Jet 4.0 provider.
                Dim sgeodataConnectionString As String = String.Concat("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=", System.Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFiles), "\DalraRel\geodata.mdb;Persist Security Info=False")
                ' Two criteria reused for every postal code: index 0 matches the postal code and
                ' index 1 the country.
                Dim aCriteria(1) As Act.Framework.Lookups.Criteria

                ' Without the status form there is nowhere to show progress, so the run records an
                ' error on ErrorManager and stops.
                Dim frmStatus As StatusForm1 = TryCast(sender, StatusForm1)
                If Not frmStatus Is Nothing Then
                    frmStatus.progressBar1.Style = System.Windows.Forms.ProgressBarStyle.Marquee
                Else
                    Me.ErrorManager.SetError("Status Fenster konnte nicht initialisiert werden.")
                    Exit Sub
                End If

                Dim oCurrentMutableEntity As Act.Framework.MutableEntities.MutableEntity

                ' The search must start from the detail view that matches the configured region;
                ' the current record there supplies the default postal code and country. Any other
                ' region, or any other view, ends the run with a message.
                Select Case _oActRegion
                    Case ActRegion.Contact
                        If ActGlobal.getCurrentActView(Me.oActApp) = ActGlobal.ActView.ContactDetailView Then
                            oCurrentMutableEntity = Me.oActApp.ApplicationState.CurrentContact
                        Else
                            MsgBox("Diese UmkreisSuche kann nur in der Kontakt Detail Ansicht ausgeführt werden.")
                            Exit Sub
                        End If

                    Case ActRegion.Group
                        If ActGlobal.getCurrentActView(Me.oActApp) = ActGlobal.ActView.GroupDetailView Then
                            oCurrentMutableEntity = Me.oActApp.ApplicationState.CurrentGroup
                        Else
                            MsgBox("Diese UmkreisSuche kann nur in der Gruppen Detail Ansicht ausgeführt werden.")
                            Exit Sub
                        End If

                    Case ActRegion.Company
                        If ActGlobal.getCurrentActView(Me.oActApp) = ActGlobal.ActView.CompanyDetailView Then
                            oCurrentMutableEntity = Me.oActApp.ApplicationState.CurrentCompany
                        Else
                            MsgBox("Diese UmkreisSuche kann nur in der Firmen Detail Ansicht ausgeführt werden.")
                            Exit Sub
                        End If

                    Case Else
                        MsgBox("Diese UmkreisSuche ist für keine Ansicht spezifiziert. Bitte überprüfen Sie die Einstellungen.")
                        Exit Sub

                End Select

                ' Both Act fields are resolved by name for the region. A lookup error is shown and
                ' cleared so that it does not linger on the field object, and the run ends.
                Dim oActFieldPLZ As New ActField(Me.oActApp)
                Dim oActFieldLand As New ActField(Me.oActApp)

                oActFieldPLZ.loadFieldByName(_oActRegion, _sFieldPLZ)
                If oActFieldPLZ.ErrorManager.HasAnError Then
                    MsgBox(oActFieldPLZ.ErrorManager.ErrorMessage)
                    oActFieldPLZ.ErrorManager.ClearError()
                    Exit Sub
                End If

                oActFieldLand.loadFieldByName(_oActRegion, _sFieldLand)
                If oActFieldLand.ErrorManager.HasAnError Then
                    MsgBox(oActFieldLand.ErrorManager.ErrorMessage)
                    oActFieldLand.ErrorManager.ClearError()
                    Exit Sub
                End If

                ' The record's values only prefill the input boxes and the user may replace them;
                ' the radius prompt always starts at 10 km.
                sPostleitzahl = CStr(oActFieldPLZ.getValue(oCurrentMutableEntity))
                sLand = CStr(oActFieldLand.getValue(oCurrentMutableEntity))
                sUmkreis = "10"

                ' InputBox returns an empty string when cancelled, so cancelling or clearing any
                ' of the three prompts ends the run without a message.
                sPostleitzahl = InputBox("Postleitzahl:", "Eingabe der Postleitzahl", sPostleitzahl)
                If sPostleitzahl = String.Empty Then Exit Sub
                sLand = InputBox("Land:", "Eingabe des Landes", sLand)
                If sLand = String.Empty Then Exit Sub
                sUmkreis = InputBox("Umkreis in Kilometern:", "Eingabe des Umkreis", sUmkreis)
                If sUmkreis = String.Empty Then Exit Sub

                Dim dUmkreis As Double
                ' Parsed in the user's culture, so with a comma-decimal culture "7,5" becomes 7.5.
                ' Text that does not parse ends the run silently.
                If Not Double.TryParse(sUmkreis, NumberStyles.Any, CultureInfo.CurrentCulture, dUmkreis) Then
                    Exit Sub
                End If
                ' The accepted range is 3 to 500 km inclusive; values outside it show a message
                ' and end the run.
                If dUmkreis < 3.0# Or dUmkreis > 500.0# Then
                    MsgBox("Der Wert für den Umkreis muss zwischen 3 und 500 liegen.", MsgBoxStyle.Information, csMsgBoxTitle)
                    Exit Sub
                End If

                Dim sPostleitzahlLand As String = sFromPLZLand

                ' From here on the connection may be open, so each failure below jumps to
                ' GeoDatenbankSchliessen instead of returning.
                Dim oConnection As OleDbConnection
                Try
                    oConnection = New OleDbConnection(sgeodataConnectionString)
                    oConnection.Open()
                Catch exOleConnect As Exception
                    MsgBox("Es ist ein Fehler beim Verbinden mit der GeoData-Datenbank aufgetreten." & ControlChars.CrLf & exOleConnect.Message, MsgBoxStyle.Exclamation, csMsgBoxTitle)
                    Exit Sub
                End Try

                Dim ocmdLaengeBreite As OleDbCommand
                Dim oRS As OleDbDataReader
                Try
                    ocmdLaengeBreite = New OleDbCommand(sPostleitzahlLand, oConnection)
                    ocmdLaengeBreite.Parameters.AddWithValue("@PLZ", sPostleitzahl)
                    ocmdLaengeBreite.Parameters.AddWithValue("@Land", sLand)
                    oRS = ocmdLaengeBreite.ExecuteReader()
                Catch exOleQuery As Exception
                    MsgBox("Es ist ein Fehler beim Abfragen von Daten in der GeoData-Datenbank aufgetreten." & ControlChars.CrLf & exOleQuery.Message, MsgBoxStyle.Exclamation, csMsgBoxTitle)
                    GoTo GeoDatenbankSchliessen
                End Try

                ' If the code/country pair has no coordinates, a message is shown and control
                ' falls through to the cleanup.
                If Not oRS.HasRows Then
                    MsgBox(String.Format("Es wurden keine Koordinaten für die PLZ '{0}' im Land '{1}' gefunden.", sPostleitzahl, sLand), MsgBoxStyle.Information, csMsgBoxTitle)
                Else

                    ' If several rows match, the coordinates of the last row read are used.
                    Do While oRS.Read()
                        sFoundLaenge = oRS.GetString(0)
                        sFoundBreite = oRS.GetString(1)
                    Loop
                    ' The stored coordinates use "." as the decimal separator whatever the user's
                    ' culture. The same format later writes the bounds into the SQL text, where a
                    ' comma would break the numbers.
                    Dim oNumberFormatInfo As NumberFormatInfo = System.Globalization.CultureInfo.CreateSpecificCulture("").NumberFormat
                    oNumberFormatInfo.NumberDecimalSeparator = "."
                    Dim dInputLaenge As Double
                    If Not Double.TryParse(sFoundLaenge, NumberStyles.Any, oNumberFormatInfo, dInputLaenge) Then
                        MsgBox(String.Format("Falscher Laengenwert '{0}'.", sFoundLaenge), MsgBoxStyle.Exclamation, csMsgBoxTitle)
                        GoTo GeoDatenbankSchliessen
                    End If
                    Dim dInputBreite As Double
                    If Not Double.TryParse(sFoundBreite, NumberStyles.Any, oNumberFormatInfo, dInputBreite) Then
                        MsgBox(String.Format("Falscher Breitenwert '{0}'.", sFoundBreite), MsgBoxStyle.Exclamation, csMsgBoxTitle)
                        GoTo GeoDatenbankSchliessen
                    End If

                    ' Degrees to radians, since Math.Cos and the arc division work in radians.
                    Dim dEingabeLaengeRAD As Double = (dInputLaenge * Math.PI) / 180.0#
                    Dim dEingabeBreiteRAD As Double = (dInputBreite * Math.PI) / 180.0#

                    ' Kilometres to metres, to match the radius constant; sUmkreis keeps the text
                    ' as entered for the status bar.
                    dUmkreis *= 1000.0#

                    ' Berechnungen
                    Dim dMinLaengeRAD As Double = dEingabeLaengeRAD - (dUmkreis / (dErdradiusKM * Math.Cos(dEingabeBreiteRAD)))
                    ' Latitude spans the radius divided by the earth radius, and longitude is
                    ' widened by 1/cos(latitude) because meridians converge. Example: 10 km around
                    ' 8.5 E, 50.0 N gives 10000/6378137 = 0.0015679 rad = 0.0898 degrees of
                    ' latitude, and 0.0898/cos 50 = 0.0898/0.6428 = 0.1397 degrees of longitude.
                    ' Laenge then runs from 8.36025 to 8.63975 and Breite from 49.91017 to
                    ' 50.08983.
                    Dim dMaxLaengeRAD As Double = dEingabeLaengeRAD + (dUmkreis / (dErdradiusKM * Math.Cos(dEingabeBreiteRAD)))
                    ' The box is a rectangle, so postal codes in its corners can lie up to about
                    ' 1.41 times the radius from the centre.
                    Dim dMinBreiteRAD As Double = dEingabeBreiteRAD - (dUmkreis / dErdradiusKM)
                    Dim dMaxBreiteRAD As Double = dEingabeBreiteRAD + (dUmkreis / dErdradiusKM)

                    ' Back to degrees, the unit the database stores.
                    Dim dMinLaengeGRA As Double = dMinLaengeRAD * 180 / Math.PI
                    Dim dMaxLaengeGRA As Double = dMaxLaengeRAD * 180 / Math.PI
                    Dim dMinBreiteGRA As Double = dMinBreiteRAD * 180 / Math.PI
                    Dim dMaxBreiteGRA As Double = dMaxBreiteRAD * 180 / Math.PI

                    ' "00.00000" gives at least two integer digits and five decimals, e.g. 8.5
                    ' becomes "08.50000".
                    Dim sMinLaenge As String = dMinLaengeGRA.ToString("00.00000", oNumberFormatInfo)
                    Dim sMaxLaenge As String = dMaxLaengeGRA.ToString("00.00000", oNumberFormatInfo)
                    Dim sMinBreite As String = dMinBreiteGRA.ToString("00.00000", oNumberFormatInfo)
                    Dim sMaxBreite As String = dMaxBreiteGRA.ToString("00.00000", oNumberFormatInfo)

                    ' The first reader is closed before the same connection runs the box query.
                    oRS.Close()

                    sPostleitzahlLand = String.Format(sFromLaengeBreite, sMinLaenge, sMaxLaenge, sMinBreite, sMaxBreite)

                    Try
                        ocmdLaengeBreite = New OleDbCommand(sPostleitzahlLand, oConnection)
                        oRS = ocmdLaengeBreite.ExecuteReader()
                    Catch exOleQuery As Exception
                        MsgBox("Es ist ein Fehler beim Abfragen von Daten in der GeoData-Datenbank aufgetreten." & ControlChars.CrLf & exOleQuery.Message, MsgBoxStyle.Exclamation, csMsgBoxTitle)
                        GoTo GeoDatenbankSchliessen
                    End Try

                    ' An empty box ends with a message, and no Act list is changed.
                    If Not oRS.HasRows Then
                        MsgBox(String.Format("Es wurden keine PLZs in der Umgebung der PLZ '{0}' im Land '{1}' gefunden.", sPostleitzahl, sLand), MsgBoxStyle.Information, csMsgBoxTitle)
                    Else

                        Dim iCount As Integer = 0
                        Dim sPLZLand As String = String.Empty

                        ' Each field descriptor is turned into a criteria column once, before the
                        ' loop, and reused for every postal code.
                        If oActFieldPLZ.Descriptor Is Nothing Then
                            MsgBox(String.Format("Es konnte nicht das ACT! Feld '{0}' gefunden werden.", _sFieldPLZ), MsgBoxStyle.Information, csMsgBoxTitle)
                            GoTo GeoDatenbankSchliessen
                        End If
                        Dim oFieldDescriptorPLZ As Act.Framework.Lookups.CriteriaColumn = oActFieldPLZ.getCriteriaColumn()

                        If oActFieldLand.Descriptor Is Nothing Then
                            MsgBox(String.Format("Es konnte nicht das ACT! Feld '{0}' gefunden werden.", _sFieldLand), MsgBoxStyle.Information, csMsgBoxTitle)
                            GoTo GeoDatenbankSchliessen
                        End If
                        Dim oFieldDescriptorLand As Act.Framework.Lookups.CriteriaColumn = oActFieldLand.getCriteriaColumn()

                        ' Collects the IDs of matching records across all postal codes; they are
                        ' loaded and shown together after the loop.
                        Dim alIDs As New ArrayList

                        ' One Act lookup per postal code in the box. Errors while reading a row,
                        ' building criteria or reading company IDs leave the loop with Exit Do and
                        ' still show what was collected. Lookup failures and a cancel jump to the
                        ' cleanup and show nothing.
                        Do While oRS.Read()
                            iCount += 1
                            Dim sCurrentPLZ As String
                            Dim sCurrentLand As String

                            Try
                                sPLZLand = String.Concat(String.Format("{0}. {1} {2} ", iCount, oRS.GetString(0), oRS.GetString(1)), ControlChars.CrLf)
                                sCurrentPLZ = oRS.GetString(0)
                                sCurrentLand = oRS.GetString(1)

                                ' The labels show the code being checked and the number of records
                                ' found so far. DoEvents lets the form repaint and process a
                                ' Cancel click before the flag is checked.
                                frmStatus.lblInfo1.Text = String.Format("Überprüfe PLZ '{0}'" & ControlChars.CrLf & "im Land '{1}'", sCurrentPLZ, sCurrentLand)
                                frmStatus.lblInfo2.Text = String.Format("Bis jetzt gefundene {0}: {1}", getRegionName(_oActRegion, True), alIDs.Count)
                                System.Windows.Forms.Application.DoEvents()
                                System.Windows.Forms.Application.DoEvents()

                                ' A cancel jumps straight to the cleanup; records already found are
                                ' not shown.
                                If _Cancel Then
                                    GoTo GeoDatenbankSchliessen
                                End If

                            Catch exStringBuilderString As Exception
                                MsgBox("Fehler beim Lesen der PLZ- und Land-Werte aus der GeoDaten.mdb" & ControlChars.CrLf & exStringBuilderString.ToString)
                                Exit Do
                            End Try

                            Try
                                ' The postal code must match exactly, while the country only has
                                ' to start with the value from the geodata table; the two
                                ' conditions are joined with And.
                                aCriteria(0) = New Act.Framework.Lookups.Criteria(Act.Framework.Lookups.LogicalOperator.None, CType(0, Byte), CType(0, Byte), oFieldDescriptorPLZ, Act.Framework.Lookups.OperatorEnum.Equal, sCurrentPLZ)
                                aCriteria(1) = New Act.Framework.Lookups.Criteria(Act.Framework.Lookups.LogicalOperator.And, CType(0, Byte), CType(0, Byte), oFieldDescriptorLand, Act.Framework.Lookups.OperatorEnum.LikeStart, sCurrentLand)
                            Catch exCriteria As Exception
                                MsgBox("Fehler beim Aufbau der ACT!-FilterCriteria." & ControlChars.CrLf & exCriteria.ToString)
                                Exit Do
                            End Try

                            Select Case _oActRegion
                                Case ActRegion.Contact
                                    Dim oLUFContacts As Act.Framework.Lookups.ContactLookup
                                    Dim oContacts As Act.Framework.Contacts.ContactList
                                    Try
                                        ' Contacts matching both criteria; the IDs of all of them
                                        ' are appended to alIDs.
                                        oLUFContacts = Me.oActApp.ActFramework.Lookups.LookupContactsReplace(aCriteria, True, True)
                                        oContacts = oLUFContacts.GetContacts(Nothing)
                                    Catch exContact As Exception
                                        MsgBox(String.Format("Es ist ein Fehler beim Suchen nach Kontakten mit der Postleitzahl '{0}' und dem Land '{1}' aufgetreten.", sCurrentPLZ, sCurrentLand) & ControlChars.CrLf & exContact.Message, MsgBoxStyle.Exclamation, csMsgBoxTitle)
                                        GoTo GeoDatenbankSchliessen
                                    End Try

                                    If oContacts.Count > 0 Then
                                        For iContact As Integer = 0 To oContacts.Count - 1
                                            alIDs.Add(oContacts(iContact).ID)
                                        Next
                                    End If
                                Case ActRegion.Group
                                    Dim oLUFGroups As Act.Framework.Lookups.GroupLookup
                                    Dim oGroups As Act.Framework.Groups.GroupList
                                    Try
                                        oLUFGroups = Me.oActApp.ActFramework.Lookups.LookupGroupsReplace(aCriteria)
                                        oGroups = oLUFGroups.GetGroups(Nothing)
                                    Catch exGroup As Exception
                                        MsgBox(String.Format("Es ist ein Fehler beim Suchen nach Gruppen mit der Postleitzahl '{0}' und dem Land '{1}' aufgetreten.", sCurrentPLZ, sCurrentLand) & ControlChars.CrLf & exGroup.Message, MsgBoxStyle.Exclamation, csMsgBoxTitle)
                                        GoTo GeoDatenbankSchliessen
                                    End Try

                                    If oGroups.Count > 0 Then
                                        For iGroup As Integer = 0 To oGroups.Count - 1
                                            alIDs.Add(oGroups(iGroup).ID)
                                        Next
                                    End If
                                Case ActRegion.Company
                                    Dim oLUFCompanies As Act.Framework.Lookups.CompanyLookup
                                    Dim oCompanies As Act.Framework.Companies.CompanyList
                                    Try
                                        oLUFCompanies = Me.oActApp.ActFramework.Lookups.LookupCompaniesReplace(aCriteria)
                                        oCompanies = oLUFCompanies.GetCompanies(Nothing)
                                    Catch exComp As Exception
                                        MsgBox(String.Format("Es ist ein Fehler beim Suchen nach Firmen mit der Postleitzahl '{0}' und dem Land '{1}' aufgetreten.", sCurrentPLZ, sCurrentLand) & ControlChars.CrLf & exComp.Message, MsgBoxStyle.Exclamation, csMsgBoxTitle)
                                        GoTo GeoDatenbankSchliessen
                                    End Try
                                    ' Unlike the contact and group branches, this branch checks
                                    ' the company list and each of its entries for Nothing before
                                    ' reading IDs.
                                    Try
                                        If Not oCompanies Is Nothing Then
                                            If oCompanies.Count > 0 Then
                                                For iCompany As Integer = 0 To oCompanies.Count - 1
                                                    If Not oCompanies(iCompany) Is Nothing Then
                                                        alIDs.Add(oCompanies(iCompany).ID)
                                                    End If
                                                Next
                                            End If
                                        End If
                                    Catch exCompanyList As Exception
                                        MsgBox("Fehler beim Ermitteln der Firmen-GUID" & ControlChars.CrLf & exCompanyList.ToString)
                                        Exit Do
                                    End Try
                            End Select
                        Loop

                        ' The collected IDs are loaded as one list, sorted like the current list
                        ' when one exists, and made the current list. The list view opens only for
                        ' more than one record, and status bar panel 1 reports the count together
                        ' with the radius as entered.
                        Select Case _oActRegion
                            Case ActRegion.Contact
                                Dim oCts As ContactList
                                Try
                                    If Me.oActApp.ApplicationState.CurrentContactList Is Nothing Then
                                        oCts = Me.oActApp.ActFramework.Contacts.GetContactsByID(Nothing, alIDs.ToArray(GetType(System.Guid)))
                                    Else
                                        oCts = Me.oActApp.ActFramework.Contacts.GetContactsByID(Me.oActApp.ApplicationState.CurrentContactList.SortCriteria, alIDs.ToArray(GetType(System.Guid)))
                                    End If
                                    If Not oCts Is Nothing Then
                                        Me.oActApp.ApplicationState.SetCurrentContactList(oCts, Nothing)
                                        If oCts.Count > 1 Then
                                            ' With one record or none the view is left as it is,
                                            ' although the current list is still replaced.
                                            Me.oActApp.UIContactManager.ShowListView()
                                        End If
                                        System.Windows.Forms.Application.DoEvents()
                                        System.Windows.Forms.Application.DoEvents()
                                        Me.oActApp.StatusBar.Panels(1).Text = String.Format("Es wurden {0} Kontakte in einem Umkreis von {1} km um das Postleitzahlengebiet '{2}' gefunden.", oCts.Count, sUmkreis, sPostleitzahl)
                                    Else
                                        Me.oActApp.StatusBar.Panels(1).Text = String.Format("Es wurden keine Kontakte in einem Umkreis von {0} km um das Postleitzahlengebiet '{1}' gefunden.", sUmkreis, sPostleitzahl)
                                    End If
                                Catch exContact As Exception
                                    MsgBox("Fehler beim Anzeigen des Kontaktes bzw. Kontaktliste." & ControlChars.CrLf & exContact.ToString)
                                End Try
                            Case ActRegion.Group
                                Dim oGrps As GroupList
                                Try
                                    If Me.oActApp.ApplicationState.CurrentGroupList Is Nothing Then
                                        oGrps = Me.oActApp.ActFramework.Groups.GetGroupsByID(Nothing, alIDs.ToArray(GetType(System.Guid)))
                                    Else
                                        oGrps = Me.oActApp.ActFramework.Groups.GetGroupsByID(Me.oActApp.ApplicationState.CurrentGroupList.SortCriteria, alIDs.ToArray(GetType(System.Guid)))
                                    End If
                                    If Not oGrps Is Nothing Then
                                        Me.oActApp.ApplicationState.CurrentGroupList = oGrps
                                        If oGrps.Count > 1 Then
                                            Me.oActApp.UIGroupManager.ShowListView()
                                        End If
                                        System.Windows.Forms.Application.DoEvents()
                                        System.Windows.Forms.Application.DoEvents()
                                        Me.oActApp.StatusBar.Panels(1).Text = String.Format("Es wurden {0} Gruppen in einem Umkreis von {1} km um das Postleitzahlengebiet '{2}' gefunden.", oGrps.Count, sUmkreis, sPostleitzahl)
                                    Else
                                        Me.oActApp.StatusBar.Panels(1).Text = String.Format("Es wurden keine Gruppen in einem Umkreis von {0} km um das Postleitzahlengebiet '{1}' gefunden.", sUmkreis, sPostleitzahl)
                                    End If
                                Catch exGroup As Exception
                                    MsgBox("Fehler beim Anzeigen der Gruppe bzw. Gruppenliste." & ControlChars.CrLf & exGroup.ToString)
                                End Try
                            Case ActRegion.Company
                                Dim oComps As CompanyList
                                Try
                                    If Me.oActApp.ApplicationState.CurrentCompanyList Is Nothing Then
                                        oComps = Me.oActApp.ActFramework.Companies.GetCompaniesByID(Nothing, alIDs.ToArray(GetType(System.Guid)))
                                    Else
                                        oComps = Me.oActApp.ActFramework.Companies.GetCompaniesByID(Me.oActApp.ApplicationState.CurrentCompanyList.SortCriteria, alIDs.ToArray(GetType(System.Guid)))
                                    End If
                                    If Not oComps Is Nothing Then
                                        Me.oActApp.ApplicationState.CurrentCompanyList = oComps
                                        If oComps.Count > 1 Then
                                            Me.oActApp.UICompanyManager.ShowListView()
                                        End If
                                        System.Windows.Forms.Application.DoEvents()
                                        System.Windows.Forms.Application.DoEvents()
                                        Me.oActApp.StatusBar.Panels(1).Text = String.Format("Es wurden {0} Firmen in einem Umkreis von {1} km um das Postleitzahlengebiet '{2}' gefunden.", oComps.Count, sUmkreis, sPostleitzahl)
                                    Else
                                        Me.oActApp.StatusBar.Panels(1).Text = String.Format("Es wurden keine Firmen in einem Umkreis von {0} km um das Postleitzahlengebiet '{1}' gefunden.", sUmkreis, sPostleitzahl)
                                    End If
                                Catch exComp As Exception
                                    MsgBox("Fehler beim Anzeigen der Firma bzw. Firmenliste." & ControlChars.CrLf & exComp.ToString)
                                End Try
                        End Select
                    End If

                End If

' Reached on normal completion and by every GoTo. The reader is closed only if it is still open,
' then the connection is closed.
GeoDatenbankSchliessen:
                ' Geodatenbankverbindung abbauen
                If Not oRS Is Nothing AndAlso Not oRS.IsClosed Then
                    oRS.Close()
                End If
                If Not oConnection Is Nothing Then
                    oConnection.Close()
                    oConnection = Nothing
                End If

            Catch ex As Exception
                MsgBox("Fehler in UmkreisSucheClass.runUmkreisSuche_Start()" & ControlChars.CrLf & ControlChars.CrLf & ex.ToString)
            End Try

        End Sub

    End Class
End Namespace
