' Runs a radius search around a postcode inside the Act! host: it asks for a postcode, country and
' radius, reads that postcode's coordinates from a local Access geodata database, and computes a
' latitude/longitude box around them. It then queries every postcode inside the box and looks up
' matching contacts, groups, companies or opportunities in Act! by postcode and country. Finally
' it shows the matches as the current list. runUmkreisSuche stores the region and field names and
' opens a modal status dialog that calls runUmkreisSuche_Start as its start handler and Cancel as
' its cancel handler. The two handlers share the _Cancel flag, which the per-postcode loop polls.
Imports System.Resources
Imports System.Windows.Forms
Imports Act.Framework.Companies
Imports Act.Framework.Contacts
Imports Act.Framework.Groups
Imports Act.Framework.Lookups
Imports Act.Framework.MutableEntities
Imports Act.Framework.Opportunities
Imports Act.Shared.Collections
Imports Act.UI

Namespace UmkreisSuche
''' <summary>
''' One instance serves one host application; the three underscore fields hold the settings of the
''' current search between runUmkreisSuche and its start handler.
''' </summary>
Public Class UmkreisSucheClass : Implements IHasErrorManager

#Region "Class Level Fields"
    ''' <summary>
    ''' Host application used to own the status dialog, read the current record and view, run Act!
    ''' lookups, replace the current list and write the status bar.
    ''' </summary>
    Private WithEvents oActApp As ActApplication
    ''' <summary>
    ''' Created in New and exposed through ErrorManager; the start handler records an error here
    ''' when its sender is not a StatusForm1.
    ''' </summary>
    Private oErrorManager As IErrorManager

    ''' <summary>
    ''' Set by Cancel, reset to False before each dialog is shown, and checked once per postcode row
    ''' in the search loop.
    ''' </summary>
    Private _Cancel As Boolean

    ''' <summary>
    ''' Region, postcode field name and country field name of the current search; runUmkreisSuche
    ''' must set them before the dialog starts runUmkreisSuche_Start, which reads them.
    ''' </summary>
    Private _oActRegion As ActGlobal.ActRegion
    Private _sFieldPLZ As String
    Private _sFieldLand As String

    Public ReadOnly Property ErrorManager() As IErrorManager Implements IHasErrorManager.ErrorManager
        Get
            Return Me.oErrorManager
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Stores the host application and creates the error manager; errors are shown in a message box
    ''' rather than thrown to the caller.
    ''' </summary>
    Public Sub New(ByRef actApp As ActApplication)
        Try
            oActApp = actApp

            ' A failure while creating the error manager is swallowed and leaves ErrorManager as
            ' Nothing.
            Try
                If Me.oErrorManager Is Nothing Then
                    Me.oErrorManager = New ErrorManager("Class: " & Me.GetType().FullName)
                End If
            Catch ex As Exception

            End Try

        Catch ex As Exception
            MsgBox("Fehler in UmkreisSucheClass.New()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Entry point of a search: stores its arguments in the fields, rejects empty field names, then
    ''' shows the status dialog modally so the search runs inside it.
    ''' </summary>
    Public Sub runUmkreisSuche(ByVal oActRegion As ActGlobal.ActRegion, ByVal sFieldPLZ As String, ByVal sFieldLand As String)
        Try
            Me._oActRegion = oActRegion
            Me._sFieldPLZ = sFieldPLZ
            Me._sFieldLand = sFieldLand

            ' Both field names are required because the start handler loads both Act! fields by
            ' name and filters on both; an empty name ends the call with a message and shows no
            ' dialog.
            If String.IsNullOrEmpty(Me._sFieldPLZ) Then
                MsgBox(ResUmkreisSuche.keinFeldPLZ)
                Exit Sub
            End If
            If String.IsNullOrEmpty(Me._sFieldLand) Then
                MsgBox(ResUmkreisSuche.keinFeldLand)
                Exit Sub
            End If

            Try
                ' The dialog gets the logo and empty info labels; the start handler fills lblInfo1
                ' and lblInfo2 later with the postcode being checked and the running count.
                Dim dlg As New StatusForm1
                dlg.lblTitle.Text = "UmkreisSuche"
                dlg.lblInfo1.Text = String.Empty
                dlg.lblInfo2.Text = String.Empty
                dlg.picIcon.Image = ResUmkreisSuche.Logo32_UmkreisSuche
                dlg.StartEvent = AddressOf Me.runUmkreisSuche_Start
                dlg.CancelEvent = AddressOf Me.Cancel
                ' Resetting the flag here keeps a cancel from an earlier run from stopping the new
                ' search at its first row.
                Me._Cancel = False
                Me.oActApp.AddOwnedForm(dlg)
                ' ShowDialog blocks until the dialog closes, so the owned-form registration and
                ' Dispose below happen only after the search has finished or been cancelled.
                dlg.ShowDialog(Me.oActApp)
                Me.oActApp.RemoveOwnedForm(dlg)
                dlg.Dispose()
            Catch ex As Exception
                MsgBox("Fehler beim Anzeigen des Status-Fensters für die UmkreisSuche." & vbNewLine & vbNewLine & ex.ToString)
            End Try
        Catch ex As Exception
            MsgBox("Fehler in UmkreisSucheClass.runUmkreisSuche()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Cancel handler for the status dialog; it only sets the flag, and the search stops when its
    ''' loop next checks the flag after processing UI messages.
    ''' </summary>
    Public Sub Cancel(ByVal sender As Object, ByVal e As System.EventArgs)
        Me._Cancel = True
    End Sub

    ''' <summary>
    ''' Does the whole search. It picks the current record of the configured region, asks for
    ''' postcode, country and radius, finds the centre coordinates, and builds the bounding box.
    ''' Then it collects Act! record IDs for every postcode in the box and shows them. Each failure
    ''' shows a message and leaves the method, closing the database connection where one is open.
    ''' </summary>
    Public Sub runUmkreisSuche_Start(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' Initialiserung:
            Dim sSourceName As String = "UmkreisSuche"
            Dim oCurrentActRecord As MutableEntity

            ' für Koordinatenbestimmung
            Dim sPLZ As String
            Dim sLand As String = String.Empty
            Dim sUmkreis As String = String.Empty

            Dim sMinLaengeNew As String
            Dim sMaxLaengeNew As String
            Dim sMinBreiteNew As String
            Dim sMaxBreiteNew As String

            Dim dMaxLaengeNew As Double
            Dim dMaxBreiteNew As Double

            Dim r_laenge As Double
            Dim d_umkreis As Double

            ' Earth radius in metres; the radius is converted from kilometres to metres before it
            ' is divided by this value, so the quotients are angles in radians.
            Dim RADIUS_ERDE As Double = 6378137
            Dim minLaenge As Double
            Dim maxLaenge As Double
            Dim minBreite As Double
            Dim maxBreite As Double
            Dim minLaengeGrad As Double
            Dim maxLaengeGrad As Double
            Dim minBreiteGrad As Double
            Dim maxBreiteGrad As Double
            Dim r_breite As Double

            Dim sSelect As String
            ' The ? placeholders are positional for OleDb, so the two parameters must be added in
            ' this order; the country is upper-cased by the query, while the postcode is compared
            ' as entered.
            Dim sSQL1 As String = "Select Laenge, Breite From PLZGeoDaten Where PLZ=? And Land = UCase(?)"
            ' Laenge and Breite are stored as text, so Val turns them into numbers before the
            ' range comparison; the four placeholders take the formatted box bounds.
            Dim sSQL2 As String = "Select PLZ, Land From PLZGeoDaten Where Val(Laenge) >= {0} And Val(Laenge) <= {1} And Val(Breite) >= {2} And Val(Breite) <= {3}"

            Dim i1 As Integer
            Dim i2 As Integer
            Dim sLaengeNumStr As String = String.Empty
            Dim sBreiteNumStr As String = String.Empty

            Dim sConnection As String
            ' Points to geodata.mdb in a DalraRel folder under the common program files folder,
            ' opened through the Jet 4.0 OLE DB provider.
            sConnection = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFiles) & "\DalraRel\geodata.mdb;Persist Security Info=False"
            Dim oDBCommand As OleDb.OleDbCommand
            Dim oDBConnection As OleDb.OleDbConnection
            Dim oDBReader As OleDb.OleDbDataReader

            ' Upper bound 1 gives two criteria: index 0 for the postcode and index 1 for the
            ' country; both are overwritten for each postcode row.
            Dim oFilterCriteria(1) As Criteria
            Dim oUmkreisKontaktIDs As ArrayList
            ' bis hier Initialiserung

            ' holen des Statusfensters
            Dim dlg As StatusForm1
            ' The dialog passes itself as sender, so the cast recovers it to update its progress
            ' bar and labels during the search.
            dlg = TryCast(sender, StatusForm1)

            If dlg Is Nothing Then
                Me.ErrorManager.SetError("Status Fenster konnte nicht initialisiert werden.")
                Exit Sub
            End If

            ' A marquee bar is used because the number of postcodes in the box is not known in
            ' advance.
            dlg.progressBar1.Style = ProgressBarStyle.Marquee

            ' The search is allowed only in the detail view of its configured region, because the
            ' current record of that view supplies the default postcode and country; any other
            ' region ends the method.
            Select Case Me._oActRegion
                Case ActGlobal.ActRegion.Contact
                    If ActGlobal.getCurrentActView(Me.oActApp) = ActGlobal.ActView.ContactDetailView Then
                        oCurrentActRecord = Me.oActApp.ApplicationState.CurrentContact
                    Else
                        MsgBox("Diese UmkreisSuche kann nur in der Kontakt Detailansicht ausgeführt werden.")
                        Exit Sub
                    End If
                Case ActGlobal.ActRegion.Group
                    If ActGlobal.getCurrentActView(Me.oActApp) = ActGlobal.ActView.GroupDetailView Then
                        oCurrentActRecord = Me.oActApp.ApplicationState.CurrentGroup
                    Else
                        MsgBox("Diese UmkreisSuche kann nur in der Gruppen Detailansicht ausgeführt werden.")
                        Exit Sub
                    End If
                Case ActGlobal.ActRegion.Company
                    If ActGlobal.getCurrentActView(Me.oActApp) = ActGlobal.ActView.CompanyDetailView Then
                        oCurrentActRecord = Me.oActApp.ApplicationState.CurrentCompany
                    Else
                        MsgBox("Diese UmkreisSuche kann nur in der Firmen Detailansicht ausgeführt werden.")
                        Exit Sub
                    End If
                Case ActGlobal.ActRegion.Opportunity
                    If ActGlobal.getCurrentActView(Me.oActApp) = ActGlobal.ActView.OpportunityDetailView Then
                        oCurrentActRecord = Me.oActApp.ApplicationState.CurrentOpportunity
                    Else
                        MsgBox("Diese UmkreisSuche kann nur in der Verkaufschancen Detailansicht ausgeführt werden.")
                        Exit Sub
                    End If
                Case Else
                    MsgBox("Diese UmkreisSuche ist für keine Ansicht spezifiziert. Bitte überprüfen Sie die Einstellungen.")
                    Exit Sub
            End Select

            Dim oActFieldPLZ As New Fields.ActField(Me.oActApp)
            Dim oActFieldLand As New Fields.ActField(Me.oActApp)

            ' Both fields are resolved against the same region; a load error is shown and cleared,
            ' and the search ends before any input is asked.
            oActFieldPLZ.loadFieldByName(Me._oActRegion, Me._sFieldPLZ)
            If oActFieldPLZ.ErrorManager.HasAnError = True Then
                MsgBox(oActFieldPLZ.ErrorManager.ErrorMessage)
                oActFieldPLZ.ErrorManager.ClearError()
                Exit Sub
            End If

            oActFieldLand.loadFieldByName(Me._oActRegion, Me._sFieldLand)
            If oActFieldLand.ErrorManager.HasAnError = True Then
                MsgBox(oActFieldLand.ErrorManager.ErrorMessage)
                oActFieldLand.ErrorManager.ClearError()
                Exit Sub
            End If

            ' The record's current values become the defaults offered in the input boxes below.
            sPLZ = CStr(oActFieldPLZ.getValue(oCurrentActRecord))
            sLand = CStr(oActFieldLand.getValue(oCurrentActRecord))

            sUmkreis = "10"

            ' InputBox returns an empty string when the user cancels, so cancelling or clearing
            ' any of the three prompts ends the search without a message.
            sPLZ = InputBox("Postleitzahl:", "Eingabe der Postleitzahl", sPLZ)
            If sPLZ = String.Empty Then Exit Sub

            sLand = InputBox("Land:", "Eingabe des Landes", sLand)
            If sLand = String.Empty Then Exit Sub

            sUmkreis = InputBox("Umkreis in Kilometern:", "Eingabe des Umkreis", sUmkreis)
            If sUmkreis = String.Empty Then Exit Sub

            ' The radius is parsed with the current culture, so a German user may type 7,5; text
            ' that does not parse ends the method silently.
            If Not Double.TryParse(sUmkreis, Globalization.NumberStyles.Any, Globalization.CultureInfo.CurrentCulture, d_umkreis) Then Exit Sub
            ' For example 2 or 600 is rejected with a message, while 3 and 500 themselves are
            ' accepted.
            If d_umkreis < 3 Or d_umkreis > 500 Then
                MsgBox("Der Wert für den Umkreis muss zwischen 3 und 500 liegen.", MsgBoxStyle.Information, sSourceName)
                Exit Sub
            End If

            sSelect = sSQL1

            Try
                oDBConnection = New OleDb.OleDbConnection(sConnection)
                oDBConnection.Open()
            Catch exc As Exception
                MsgBox("Es ist ein Fehler beim Verbinden mit der GeoData-Datenbank aufgetreten." & vbNewLine & exc.Message & vbNewLine & "ConnectionStirng: " & sConnection, MsgBoxStyle.Exclamation, sSourceName)
                Exit Sub
            End Try

            Try
                oDBCommand = New OleDb.OleDbCommand(sSelect, oDBConnection)
                ' The names given here are ignored by OleDb; only the order matters, matching
                ' PLZ=? and then Land=?.
                oDBCommand.Parameters.AddWithValue("@PLZ", sPLZ)
                oDBCommand.Parameters.AddWithValue("@Land", sLand)
                oDBReader = oDBCommand.ExecuteReader
            Catch exc As Exception
                MsgBox("Es ist ein Fehler beim Abfragen von Daten in der GeoData-Datenbank aufgetreten." & vbNewLine & exc.Message, MsgBoxStyle.Exclamation, sSourceName)
                oDBConnection.Close()
                Exit Sub
            End Try

            ' A postcode/country pair missing from the database ends the search here, before any
            ' box is computed.
            If Not oDBReader.HasRows Then
                MsgBox(String.Format("Es wurden keine Koordinaten für die PLZ '{0}' im Land '{1}' gefunden.", sPLZ, sLand), MsgBoxStyle.Information, sSourceName)
                oDBConnection.Close()
                Exit Sub
            End If
            ' Every row overwrites the two strings, so if the pair occurs more than once, the
            ' coordinates of the last row read are used.
            Do While oDBReader.Read
                sLaengeNumStr = oDBReader.GetString(0)
                sBreiteNumStr = oDBReader.GetString(1)
            Loop

            ' Umrechnung von String in Double und Sichern des Winkels
            Dim oNFI As System.Globalization.NumberFormatInfo = System.Globalization.CultureInfo.CreateSpecificCulture("").NumberFormat
            ' The database strings use a point as decimal separator, so this format is used both
            ' to parse them and to format the bounds written into the second query.
            oNFI.NumberDecimalSeparator = "."

            If Not Double.TryParse(sLaengeNumStr, Globalization.NumberStyles.Any, oNFI, dMaxLaengeNew) Then
                MsgBox(String.Format("Falscher Laengenwert '{0}'.", sLaengeNumStr), MsgBoxStyle.Exclamation, sSourceName)
                oDBReader.Close()
                oDBConnection.Close()
                Exit Sub
            End If
            If Not Double.TryParse(sBreiteNumStr, Globalization.NumberStyles.Any, oNFI, dMaxBreiteNew) Then
                MsgBox(String.Format("Falscher Breitenwert '{0}'.", sBreiteNumStr), MsgBoxStyle.Exclamation, sSourceName)
                oDBReader.Close()
                oDBConnection.Close()
                Exit Sub
            End If

            ' The centre coordinates are converted from degrees to radians because Math.Cos and
            ' the arc-length quotients below work in radians.
            r_laenge = dMaxLaengeNew * Math.PI / 180
            r_breite = dMaxBreiteNew * Math.PI / 180

            ' From here d_umkreis holds metres, while sUmkreis still holds the kilometre text
            ' shown in the status bar at the end.
            d_umkreis *= 1000 ' aus Kilometern Meter erzeugen!

            ' berechne die min. max. Grade.
            minLaenge = r_laenge - (d_umkreis / (RADIUS_ERDE * Math.Cos(r_breite)))
            ' Longitude lines converge toward the poles, so the longitude half-width is the radius
            ' divided by the circle of latitude's radius, RADIUS_ERDE times cos(latitude); it
            ' grows with latitude.
            maxLaenge = r_laenge + (d_umkreis / (RADIUS_ERDE * Math.Cos(r_breite)))
            ' The latitude half-width is the radius divided by RADIUS_ERDE, the same at every
            ' latitude.
            minBreite = r_breite - (d_umkreis / RADIUS_ERDE)
            maxBreite = r_breite + (d_umkreis / RADIUS_ERDE)

            ' Example with 10 km around latitude 50 and longitude 8: the latitude half-width is
            ' 10000/6378137 rad, about 0.08983 degrees, and the longitude half-width is that
            ' divided by cos 50 degrees (0.64279), about 0.13975 degrees, giving a box from about
            ' 49.91017 to 50.08983 and 7.86025 to 8.13975.
            minLaengeGrad = minLaenge * 180 / Math.PI
            maxLaengeGrad = maxLaenge * 180 / Math.PI
            minBreiteGrad = minBreite * 180 / Math.PI
            maxBreiteGrad = maxBreite * 180 / Math.PI

            ' The bounds go into the SQL text as numbers and are compared with the stored text
            ' values converted by Val. That is why they use "." as the decimal separator; for
            ' example, 8.5 becomes "08.50000".
            sMinLaengeNew = minLaengeGrad.ToString("00.00000", oNFI)
            sMaxLaengeNew = maxLaengeGrad.ToString("00.00000", oNFI)
            sMinBreiteNew = minBreiteGrad.ToString("00.00000", oNFI)
            sMaxBreiteNew = maxBreiteGrad.ToString("00.00000", oNFI)

            'Ermittelung der Koordinatengrenzen Ende

            oDBReader.Close()
            ' The first reader is closed just above so the same connection can run the box query;
            ' the bounds are inserted into the SQL text rather than passed as parameters.
            sSelect = String.Format(sSQL2, sMinLaengeNew, sMaxLaengeNew, sMinBreiteNew, sMaxBreiteNew)

            Try
                oDBCommand = New OleDb.OleDbCommand(sSelect, oDBConnection)
                oDBReader = oDBCommand.ExecuteReader
            Catch exc As Exception
                MsgBox("Es ist ein Fehler beim Abfragen von Daten in der GeoData-Datenbank aufgetreten." & vbNewLine & exc.Message, MsgBoxStyle.Exclamation, sSourceName)
                oDBConnection.Close()
                Exit Sub
            End Try

            ' An empty box result ends the search without touching the current list in Act!.
            If Not oDBReader.HasRows Then
                MsgBox(String.Format("Es wurden keine PLZs in der Umgebung der PLZ '{0}' im Land '{1}' gefunden.", sPLZ, sLand), MsgBoxStyle.Information, sSourceName)
                oDBConnection.Close()
                Exit Sub
            End If
            i1 = 0
            Dim s1 As String = String.Empty
            ' Both descriptors are checked before the loop because each criteria column is built
            ' from its field's descriptor.
            If oActFieldPLZ.Descriptor Is Nothing Then
                MsgBox(String.Format("Es konnte nicht das ACT! Feld '{0}' gefunden werden.", Me._sFieldPLZ), MsgBoxStyle.Information, sSourceName)
                oDBConnection.Close()
                Exit Sub
            End If

            ' The criteria columns are built once and reused for every postcode row in the loop.
            Dim oCritColPLZ As CriteriaColumn = oActFieldPLZ.getCriteriaColumn

            If oActFieldLand.Descriptor Is Nothing Then
                MsgBox(String.Format("Es konnte nicht das ACT! Feld '{0}' gefunden werden.", Me._sFieldLand), MsgBoxStyle.Information, sSourceName)
                oDBConnection.Close()
                Exit Sub
            End If

            Dim oCritColLand As CriteriaColumn = oActFieldLand.getCriteriaColumn

            ' Collects the IDs of matching records of whichever region is searched, across all
            ' postcode rows; it starts empty for each search.
            oUmkreisKontaktIDs = New ArrayList

            Dim sLandTmp As String
            Dim sPLZTmp As String

            ' One pass per postcode in the box: update the dialog, check for cancel, look up
            ' matching Act! records, and append their IDs.
            Do While oDBReader.Read = True
                i1 += 1

                Try
                    s1 = String.Format("{0}. {1} {2} ", i1, oDBReader.GetString(0), oDBReader.GetString(1)) & vbNewLine
                    sPLZTmp = oDBReader.GetString(0)
                    sLandTmp = oDBReader.GetString(1)

                    ' The labels show the postcode being checked and how many records have been
                    ' found so far, named in the plural for the region.
                    dlg.lblInfo1.Text = String.Format("Überprüfe PLZ '{0}'" & vbNewLine & "im Land '{1}'", sPLZTmp, sLandTmp)
                    dlg.lblInfo2.Text = String.Format("Bis jetzt gefundene {0}: {1}", ActGlobal.getRegionName(Me._oActRegion, True), oUmkreisKontaktIDs.Count)
                    ' Processing pending messages lets the labels repaint and lets a click on the
                    ' dialog's cancel button run Cancel before the flag is tested below.
                    Application.DoEvents()
                    Application.DoEvents()

                    ' Cancelling ends the method without showing any of the records already
                    ' collected.
                    If Me._Cancel = True Then
                        oDBReader.Close()
                        oDBConnection.Close()
                        Exit Sub
                    End If
                Catch exc As Exception
                    ' A read error leaves the loop but not the method, so the IDs collected so far
                    ' are still shown below.
                    MsgBox("Fehler beim Lesen der PLZ- und Land-Werte aus der GeoDaten.mdb" & vbNewLine & exc.ToString)
                    Exit Do
                End Try

                'Bilden der Criteria für Kontakt Search
                ' 1. Criteria für PLZ Suche
                ' 2. Criteria für Land Suche
                Try
                    ' Postcode and country of the current row become the two filter values; the
                    ' two criteria differ in their logical and comparison operator values.
                    oFilterCriteria(0) = New Criteria(CType(1, LogicalOperator), 0, 0, oCritColPLZ, CType(3, OperatorEnum), sPLZTmp)
                    oFilterCriteria(1) = New Criteria(CType(0, LogicalOperator), 0, 0, oCritColLand, CType(1, OperatorEnum), sLandTmp)
                Catch ex As Exception
                    MsgBox("Fehler beim Aufbau der ACT!-FilterCriteria." & vbNewLine & ex.ToString)
                    Exit Do
                End Try

                ' Only the branch for the configured region runs; each branch looks up records for
                ' this one postcode and country and appends their IDs.
                Select Case Me._oActRegion
                    Case ActGlobal.ActRegion.Contact
                        Dim oContactList As ContactList
                        Dim oLookupContact As ContactLookup

                        ' A failed lookup aborts the whole search and discards all IDs collected
                        ' so far, unlike a failure while building the criteria, which only leaves
                        ' the loop.
                        Try
                            ' finden der Kontakte gemäß Criteria 1 und 2
                            oLookupContact = Me.oActApp.ActFramework.Lookups.LookupContactsReplace(oFilterCriteria, True, True)
                            oContactList = oLookupContact.GetContacts(Nothing)

                        Catch exc As Exception
                            MsgBox(String.Format("Es ist ein Fehler beim Suchen nach Kontakten mit der Postleitzahl '{0}' und dem Land '{1}' aufgetreten.", sPLZTmp, sLandTmp) & vbNewLine & exc.Message, MsgBoxStyle.Exclamation, sSourceName)
                            oDBConnection.Close()
                            Exit Sub    'bei Fehler, kompletten Vorgang abbrechen
                        End Try
                        ' The IDs of every contact in the returned list are appended in list
                        ' order.
                        If (oContactList.Count > 0) Then
                            ' Bilden einer Liste mit den Kontakt-IDs
                            For i2 = 0 To oContactList.Count - 1
                                oUmkreisKontaktIDs.Add(oContactList(i2).ID)
                            Next
                        End If
                    Case ActGlobal.ActRegion.Group
                        Dim oGroupList As GroupList
                        Dim oLookupGroup As GroupLookup

                        Try
                            ' Group lookup with the same two criteria; a failure aborts the whole
                            ' search like the contact branch.
                            oLookupGroup = Me.oActApp.ActFramework.Lookups.LookupGroupsReplace(oFilterCriteria)
                            oGroupList = oLookupGroup.GetGroups(Nothing)
                        Catch exc As Exception
                            MsgBox(String.Format("Es ist ein Fehler beim Suchen nach Gruppen mit der Postleitzahl '{0}' und dem Land '{1}' aufgetreten.", sPLZTmp, sLandTmp) & vbNewLine & exc.Message, MsgBoxStyle.Exclamation, sSourceName)
                            oDBConnection.Close()
                            Exit Sub    'bei Fehler, kompletten Vorgang abbrechen
                        End Try
                        If oGroupList.Count > 0 Then
                            ' Bilden einer Liste mit den Gruppen-IDs
                            For i2 = 0 To oGroupList.Count - 1
                                oUmkreisKontaktIDs.Add(oGroupList(i2).ID)
                            Next
                        End If
                    Case ActGlobal.ActRegion.Company
                        Dim oCompanyList As CompanyList
                        Dim oLookupCompany As CompanyLookup

                        Try
                            ' Company lookup with the same two criteria; a failure aborts the
                            ' whole search.
                            oLookupCompany = Me.oActApp.ActFramework.Lookups.LookupCompaniesReplace(oFilterCriteria)
                            oCompanyList = oLookupCompany.GetCompanies(Nothing)
                        Catch exc As Exception
                            MsgBox(String.Format("Es ist ein Fehler beim Suchen nach Firmen mit der Postleitzahl '{0}' und dem Land '{1}' aufgetreten.", sPLZTmp, sLandTmp) & vbNewLine & exc.Message, MsgBoxStyle.Exclamation, sSourceName)
                            oDBConnection.Close()
                            Exit Sub    'bei Fehler, kompletten Vorgang abbrechen
                        End Try

                        Try
                            ' Here a Nothing list and Nothing entries are skipped, and an error
                            ' while reading IDs only leaves the loop, keeping the IDs found so
                            ' far.
                            If (oCompanyList IsNot Nothing) AndAlso (oCompanyList.Count > 0) Then
                                ' Bilden einer Liste mit den Firmen-IDs
                                For i2 = 0 To oCompanyList.Count - 1
                                    If oCompanyList(i2) IsNot Nothing Then
                                        oUmkreisKontaktIDs.Add(oCompanyList(i2).ID)
                                    End If
                                Next
                            End If
                        Catch exc As Exception
                            MsgBox("Fehler beim Ermitteln der Firmen-GUID" & vbNewLine & exc.ToString)
                            Exit Do
                        End Try

                    Case ActGlobal.ActRegion.Opportunity
                        Dim oOpportunityList As OpportunityList
                        Dim oLookupOpportunity As OpportunityLookup

                        Try
                            ' Opportunity lookup with the same two criteria; a failure aborts the
                            ' whole search.
                            oLookupOpportunity = Me.oActApp.ActFramework.Lookups.LookupOpportunitiesReplace(oFilterCriteria)
                            oOpportunityList = oLookupOpportunity.GetOpportunities(Nothing)
                        Catch exc As Exception
                            MsgBox(String.Format("Es ist ein Fehler beim Suchen nach Verkaufschancen mit der Postleitzahl '{0}' und dem Land '{1}' aufgetreten.", sPLZTmp, sLandTmp) & vbNewLine & exc.Message, MsgBoxStyle.Exclamation, sSourceName)
                            oDBConnection.Close()
                            Exit Sub  'bei Fehler, kompletten Vorgang abbrechen
                        End Try

                        Try
                            ' Same handling as the company branch: Nothing lists and entries are
                            ' skipped, and an error only leaves the loop.
                            If (oOpportunityList IsNot Nothing) AndAlso (oOpportunityList.Count > 0) Then
                                ' Bilden einer Liste mit den Verkaufschancen-IDs
                                For i2 = 0 To oOpportunityList.Count - 1
                                    If oOpportunityList(i2) IsNot Nothing Then
                                        oUmkreisKontaktIDs.Add(oOpportunityList(i2).ID)
                                    End If
                                Next
                            End If
                        Catch exc As Exception
                            MsgBox("Fehler beim Ermitteln der Verkaufschancen-GUID" & vbNewLine & exc.ToString)
                            Exit Do
                        End Try
                    ' Regions other than these four already ended the method in the first Select
                    ' Case, so no IDs are added here.
                    Case Else
                        ' nichts ;-)
                End Select

            Loop

            ' Loads the collected IDs as records of the searched region and makes them the current
            ' list, keeping the current list's sort criteria when one exists.
            Select Case Me._oActRegion

                Case ActGlobal.ActRegion.Contact
                    Dim oContactListNew As ContactList
                    Try
                        'Anzeigen der Kontakt oder Kontaktliste
                        If (Me.oActApp.ApplicationState.CurrentContactList Is Nothing) Then
                            ' ToArray with GetType(Guid) builds a typed array from the ArrayList
                            ' of IDs, in the form that GetContactsByID is given here.
                            oContactListNew = Me.oActApp.ActFramework.Contacts.GetContactsByID(Nothing, oUmkreisKontaktIDs.ToArray(GetType(Guid)))
                        Else
                            oContactListNew = Me.oActApp.ActFramework.Contacts.GetContactsByID(Me.oActApp.ApplicationState.CurrentContactList.SortCriteria, oUmkreisKontaktIDs.ToArray(GetType(Guid)))
                        End If
                        If (oContactListNew IsNot Nothing) Then
                            ' Contact(s) existieren, also anzeigen!
                            Me.oActApp.ApplicationState.SetCurrentContactList(oContactListNew, Nothing)
                            ' With more than one match the list view is opened; with exactly one,
                            ' the new list becomes current without switching the view.
                            If oContactListNew.Count > 1 Then
                                ' Listenansicht anzeigen
                                Me.oActApp.UIContactManager.ShowListView()
                            End If
                            ' Pending messages are processed before the status bar text is set,
                            ' after the current list has been replaced and the view possibly
                            ' switched.
                            Application.DoEvents()
                            Application.DoEvents()
                            ' The count shown is that of the list loaded by ID, next to the radius
                            ' in kilometres and the postcode the user entered.
                            Me.oActApp.StatusBar.Panels(1).Text = String.Format("Es wurden {0} Kontakte in einem Umkreis von {1} km um das Postleitzahlengebiet '{2}' gefunden.", oContactListNew.Count, sUmkreis, sPLZ)
                        Else
                            Me.oActApp.StatusBar.Panels(1).Text = String.Format("Es wurden keine Kontakte in einem Umkreis von {0} km um das Postleitzahlengebiet '{1}' gefunden.", sUmkreis, sPLZ)
                        End If
                    Catch exc As Exception
                        ' Fehlermeldung mit MsgBox anzeigen
                        MsgBox("Fehler beim Anzeigen des Kontaktes bzw. Kontaktliste." & vbNewLine & exc.ToString)
                    End Try

                Case ActGlobal.ActRegion.Group
                    Dim oGroupListNew As GroupList
                    Try
                        'Anzeigen der Gruppe oder Gruppenliste
                        If (Me.oActApp.ApplicationState.CurrentGroupList Is Nothing) Then
                            ' Groups are loaded by ID, unsorted when no current group list exists,
                            ' otherwise with that list's sort criteria.
                            oGroupListNew = Me.oActApp.ActFramework.Groups.GetGroupsByID(Nothing, oUmkreisKontaktIDs.ToArray(GetType(Guid)))
                        Else
                            oGroupListNew = Me.oActApp.ActFramework.Groups.GetGroupsByID(Me.oActApp.ApplicationState.CurrentGroupList.SortCriteria, oUmkreisKontaktIDs.ToArray(GetType(Guid)))
                        End If
                        If (oGroupListNew IsNot Nothing) Then
                            'Gruppe/Gruppenliste vorhanden, also anzeigen!
                            Me.oActApp.ApplicationState.CurrentGroupList = oGroupListNew

                            ' As for contacts, only more than one group switches to the list view.
                            If oGroupListNew.Count > 1 Then
                                ' Listenansicht anzeigen
                                Me.oActApp.UIGroupManager.ShowListView()
                            End If
                            Application.DoEvents()
                            Application.DoEvents()
                            Me.oActApp.StatusBar.Panels(1).Text = String.Format("Es wurden {0} Gruppen in einem Umkreis von {1} km um das Postleitzahlengebiet '{2}' gefunden.", oGroupListNew.Count, sUmkreis, sPLZ)
                        Else
                            Me.oActApp.StatusBar.Panels(1).Text = String.Format("Es wurden keine Gruppen in einem Umkreis von {0} km um das Postleitzahlengebiet '{1}' gefunden.", sUmkreis, sPLZ)
                        End If
                    Catch exc As Exception
                        ' Fehlermeldung mit MsgBox anzeigen
                        MsgBox("Fehler beim Anzeigen der Gruppe bzw. Gruppenliste." & vbNewLine & exc.ToString)
                    End Try

                Case ActGlobal.ActRegion.Company
                    Dim oCompanyListNew As CompanyList
                    Try
                        'Anzeigen der Firma oder Firmenliste
                        If (Me.oActApp.ApplicationState.CurrentCompanyList Is Nothing) Then
                            ' Companies are loaded by ID, unsorted when no current company list
                            ' exists, otherwise with that list's sort criteria.
                            oCompanyListNew = Me.oActApp.ActFramework.Companies.GetCompaniesByID(Nothing, oUmkreisKontaktIDs.ToArray(GetType(Guid)))
                        Else
                            oCompanyListNew = Me.oActApp.ActFramework.Companies.GetCompaniesByID(Me.oActApp.ApplicationState.CurrentCompanyList.SortCriteria, oUmkreisKontaktIDs.ToArray(GetType(Guid)))
                        End If
                        If (oCompanyListNew IsNot Nothing) Then
                            'Firma vorhanden, also anzeigen!
                            Me.oActApp.ApplicationState.CurrentCompanyList = oCompanyListNew

                            ' As for contacts, only more than one company switches to the list
                            ' view.
                            If oCompanyListNew.Count > 1 Then
                                ' Listenansicht anzeigen
                                Me.oActApp.UICompanyManager.ShowListView()
                            End If
                            Application.DoEvents()
                            Application.DoEvents()
                            Me.oActApp.StatusBar.Panels(1).Text = String.Format("Es wurden {0} Firmen in einem Umkreis von {1} km um das Postleitzahlengebiet '{2}' gefunden.", oCompanyListNew.Count, sUmkreis, sPLZ)
                        Else
                            Me.oActApp.StatusBar.Panels(1).Text = String.Format("Es wurden keine Firmen in einem Umkreis von {0} km um das Postleitzahlengebiet '{1}' gefunden.", sUmkreis, sPLZ)
                        End If
                    Catch exc As Exception
                        ' Fehlermeldung mit MsgBox anzeigen
                        MsgBox("Fehler beim Anzeigen der Firma bzw. Firmenliste." & vbNewLine & exc.ToString)
                    End Try
                Case ActGlobal.ActRegion.Opportunity
                    Dim oOpportunityListNew As OpportunityList
                    Try
                        'Anzeigen der Verkaufschance oder Verkaufschancenliste
                        If (Me.oActApp.ApplicationState.CurrentOpportunities Is Nothing) Then
                            ' Opportunities are loaded by ID, unsorted when no current opportunity
                            ' list exists, otherwise with that list's sort criteria.
                            oOpportunityListNew = Me.oActApp.ActFramework.Opportunities.GetOpportunitiesByID(Nothing, oUmkreisKontaktIDs.ToArray(GetType(Guid)))
                        Else
                            oOpportunityListNew = Me.oActApp.ActFramework.Opportunities.GetOpportunitiesByID(Me.oActApp.ApplicationState.CurrentOpportunities.SortCriteria, oUmkreisKontaktIDs.ToArray(GetType(Guid)))
                        End If
                        If (oOpportunityListNew IsNot Nothing) Then
                            'Verkaufschance vorhanden, also anzeigen!
                            Me.oActApp.ApplicationState.CurrentOpportunities = oOpportunityListNew

                            ' As for contacts, only more than one opportunity switches to the list
                            ' view.
                            If oOpportunityListNew.Count > 1 Then
                                ' Listenansicht anzeigen
                                Me.oActApp.UIOpportunityManager.ShowListView()
                            End If
                            Application.DoEvents()
                            Application.DoEvents()
                            Me.oActApp.StatusBar.Panels(1).Text = String.Format("Es wurden {0} Verkaufschancen in einem Umkreis von {1} km um das Postleitzahlengebiet '{2}' gefunden.", oOpportunityListNew.Count, sUmkreis, sPLZ)
                        Else
                            Me.oActApp.StatusBar.Panels(1).Text = String.Format("Es wurden keine Verkaufschancen in einem Umkreis von {0} km um das Postleitzahlengebiet '{1}' gefunden.", sUmkreis, sPLZ)
                        End If
                    Catch exc As Exception
                        ' Fehlermeldung mit MsgBox anzeigen
                        MsgBox("Fehler beim Anzeigen der Verkaufschance bzw. Verkaufschancenliste." & vbNewLine & exc.ToString)
                    End Try
                Case Else
                    ' nichts
            End Select

            ' On the normal path the connection is closed here once the results are shown; the
            ' early exits above close it themselves.
            If oDBConnection IsNot Nothing Then
                oDBConnection.Close()
                oDBConnection = Nothing
            End If

        Catch ex As Exception
            ' Any exception not caught by an inner block ends the search with the full exception
            ' text in a message box.
            MsgBox("Fehler in UmkreisSucheClass.runUmkreisSuche_Start()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

End Class
End Namespace
