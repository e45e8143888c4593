' Runs a radius search over the geodata table and turns the result into the host application's
' current list of contacts, groups, companies or opportunities. runUmkreisSuche stores the region
' and the two field names in fields, then opens a modal status window. That window is handed
' runUmkreisSuche_Start and Cancel as its event handlers, and the actual work happens inside
' runUmkreisSuche_Start. That handler reads the field values of the current record and asks the
' user for a code, a country and a radius. It looks up coordinates, builds a bounding box,
' collects the IDs of matching records and publishes them as the new current list. Cancel and the
' start handler share the _Cancel flag.
Imports Act.UI
Imports Act.Shared
Imports Act.Framework

Namespace UmkreisSuche
''' <summary>
''' Implements IHasErrorManager so that callers can read errors through the ErrorManager property.
''' Most failures inside the class are shown directly with MsgBox and are not stored.
''' </summary>
Public Class UmkreisSucheClass_Old
    Implements IHasErrorManager

#Region "MEMBER VARIABLES"
    ''' <summary>
    ''' The host application object given to the constructor. It supplies the current record, the
    ''' view, the framework lookups, the list views and the status bar.
    ''' </summary>
    Private WithEvents oActApp As Act.UI.ActApplication
    ''' <summary>
    ''' Created once in the constructor. runUmkreisSuche_Start writes to it when it is not called
    ''' with a StatusForm1 as sender.
    ''' </summary>
    Private oErrorManager As IErrorManager

    ''' <summary>
    ''' Written by runUmkreisSuche and read by runUmkreisSuche_Start. The start handler therefore
    ''' sees whatever values the most recent runUmkreisSuche call stored.
    ''' </summary>
    Private _oActRegion As ActGlobal.ActRegion
    Private _sFieldPLZ As String
    Private _sFieldLand As String
    ''' <summary>
    ''' Set by Cancel and polled once per geodata row inside the search loop. runUmkreisSuche resets
    ''' it before each dialog, so a cancel from an earlier run does not stop the next one.
    ''' </summary>
    Private _Cancel As Boolean
#End Region

#Region "EVENTS"

#End Region

#Region "PROPERTIES"
    ''' <summary>
    ''' Returns the instance created in the constructor. It can be Nothing if creating that instance
    ''' threw, because that exception is swallowed.
    ''' </summary>
    Public ReadOnly Property ErrorManager() As IErrorManager Implements IHasErrorManager.ErrorManager
        Get
            Return oErrorManager
        End Get
    End Property
#End Region

#Region "METHODES"
    ''' <summary>
    ''' The error manager is created in its own Try so that a failure there is ignored and does not
    ''' reach the outer handler. The application reference is always stored first.
    ''' </summary>
    Public Sub New(ByRef actApp As Act.UI.ActApplication)
        Try
            Me.oActApp = actApp

            Try
                If oErrorManager Is Nothing Then
                    ' The class's full type name is passed in so that errors from this manager can
                    ' be told apart from those of other classes.
                    oErrorManager = New ErrorManager("Class: " & Me.GetType.FullName)
                End If
            Catch ex As System.Exception
            End Try

        Catch ex As System.Exception
            MsgBox("Fehler in UmkreisSucheClass.New()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Entry point. It checks that both field names are given, stores them with the region and
    ''' opens the status window modally. Control returns here only after that window closes.
    ''' </summary>
    Public Sub runUmkreisSuche(ByVal oActRegion As ActGlobal.ActRegion, ByVal sFieldPLZ As String, ByVal sFieldLand As String)
        Try
            Me._oActRegion = oActRegion
            Me._sFieldPLZ = sFieldPLZ
            Me._sFieldLand = sFieldLand

            ' An empty field name stops the run before any window opens. A null name stops it the
            ' same way.
            If String.IsNullOrEmpty(_sFieldPLZ) Then
                MsgBox(ResUmkreisSuche.ErrMissingZIPField)
                Exit Sub
            End If

            If String.IsNullOrEmpty(_sFieldLand) Then
                MsgBox(ResUmkreisSuche.ErrMissingCountryField)
                Exit Sub
            End If

            Try
                ' A new status window is built for each call. Its labels are cleared and then
                ' filled in later by the search loop.
                Dim oFrmStatus As New StatusForm1
                oFrmStatus.lblTitle.Text = "UmkreisSuche"
                oFrmStatus.lblInfo1.Text = String.Empty
                oFrmStatus.lblInfo2.Text = String.Empty
                oFrmStatus.picIcon.Image = ResUmkreisSuche.Logo32_UmkreisSuche
                ' The form receives these delegates rather than calling this class directly.
                ' runUmkreisSuche_Start expects the form itself as sender, because it casts sender
                ' to StatusForm1 in order to update the labels.
                oFrmStatus.StartEvent = New EventHandler(AddressOf runUmkreisSuche_Start)
                oFrmStatus.CancelEvent = New EventHandler(AddressOf Cancel)
                _Cancel = False
                oActApp.AddOwnedForm(oFrmStatus)
                ' Passing the application as owner keeps the dialog above the main window.
                ' ShowDialog blocks until the form is closed.
                oFrmStatus.ShowDialog(oActApp)
            Catch ex As System.Exception
                MsgBox("Fehler beim Anzeigen des Status-Fensters für die UmkreisSuche." & vbNewLine & vbNewLine & ex.ToString)
            End Try

        Catch ex As System.Exception
            MsgBox("Fehler in UmkreisSucheClass.runUmkreisSuche()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the flag that the search loop checks. The click that calls this can only be processed
    ''' while the loop runs Application.DoEvents.
    ''' </summary>
    Public Sub Cancel(ByVal sender As Object, ByVal e As EventArgs)
        Me._Cancel = True
    End Sub

    ''' <summary>
    ''' The search runs in five stages. First it resolves the current record and the two fields.
    ''' Then it prompts for inputs and reads the centre coordinates. Next it computes a bounding box
    ''' and queries the codes inside it. It then runs one lookup per found code and country pair and
    ''' finally publishes the collected IDs. Every early Exit Sub still passes through the Finally
    ''' block, which closes whichever database connection was opened.
    ''' </summary>
    Public Sub runUmkreisSuche_Start(ByVal sender As Object, ByVal e As EventArgs)
        Dim oConnection As System.Data.OleDb.OleDbConnection = Nothing
        Dim oACTSQLConnection As Patch.ACTDB.ACTSQLConnection = Nothing
        Try
            Dim sSenderName As String = "UmkreisSuche"
            Dim sValidateLand As String = String.Empty
            Dim sValidatePLZ As String = String.Empty
            Dim sUmkreis As String = String.Empty
            Dim sLaenge As String = String.Empty
            Dim sBreite As String = String.Empty
            Dim dUmkreis As Double
            Dim sFoundPLZ As String
            Dim sFoundLand As String

            ' Used as the earth's radius for both the latitude and the longitude offsets. This
            ' treats the earth as a sphere with the equatorial radius.
            Dim D As Double = 6378137.0# 'Radius des Äquators in Metern
            ' Centre lookup. It returns the Laenge and Breite text columns for one exact code and
            ' country pair. Both placeholders sit inside quotes, so the values are inserted as SQL
            ' string literals.
            Dim sSQL1 As String = "Select Laenge, Breite From PLZGeoDaten Where PLZ='{0}' And Land = '{1}'"
            ' Box query. It returns every code and country whose Laenge and Breite fall between
            ' the formatted bounds. Because the bounds are quoted, the comparisons are made
            ' against the formatted text of the numbers.
            Dim sSQL2 As String = "Select PLZ, Land From PLZGeoDaten Where Laenge >= '{0}' And Laenge <= '{1}' And Breite >= '{2}' And Breite <= '{3}'"
            ' Points the Jet OLE DB provider at geodata.mdb in a DalraRel folder under the
            ' machine's Common Program Files directory. If this file cannot be opened, the code
            ' offers a fallback to a server database.
            Dim sConnection As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & System.Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFiles) & "\DalraRel\geodata.mdb;Persist Security Info=False"

            Dim oUseSQLDatabase As Boolean
            Dim oDataReader As System.Data.IDataReader
            Dim oField1 As Fields.ActField
            Dim oField2 As Fields.ActField
            Dim oCriteria(1) As Lookups.Criteria
            Dim oAdaptedMEs As ArrayList

            ' The sender has to be the status form so that its labels and progress bar can be
            ' updated. Any other sender records an error in ErrorManager and ends the handler.
            Dim oFrmStatus As StatusForm1 = TryCast(sender, StatusForm1)
            If oFrmStatus Is Nothing Then
                Me.ErrorManager.SetError(ResUmkreisSuche.ErrCouldNotCreateStatusWindows)
                Exit Sub
            End If
            ' Marquee style shows activity without a percentage, because the number of matching
            ' codes is not known in advance.
            oFrmStatus.progressBar1.Style = ProgressBarStyle.Marquee

            Dim oActME As Act.Framework.MutableEntities.MutableEntity
            ' Each region is accepted only while the matching detail view is active, so oActME is
            ' always the record currently on screen. A different view, or an unknown region, shows
            ' a message and stops.
            Select Case _oActRegion
                Case ActGlobal.ActRegion.Contact
                    If ActGlobal.getCurrentActView(oActApp) = ActGlobal.ActView.ContactDetailView Then
                        oActME = oActApp.ApplicationState.CurrentContact
                    Else
                        MsgBox(ResUmkreisSuche.MsgRunThisUmkreisSucheInContactDetailView)
                        Exit Sub
                    End If
                Case ActGlobal.ActRegion.Group
                    If ActGlobal.getCurrentActView(oActApp) = ActGlobal.ActView.GroupDetailView Then
                        oActME = oActApp.ApplicationState.CurrentGroup
                    Else
                        MsgBox(ResUmkreisSuche.MsgRunThisUmkreisSucheInGroupDetailView)
                        Exit Sub
                    End If
                Case ActGlobal.ActRegion.Company
                    If ActGlobal.getCurrentActView(oActApp) = ActGlobal.ActView.CompanyDetailView Then
                        oActME = oActApp.ApplicationState.CurrentCompany
                    Else
                        MsgBox(ResUmkreisSuche.MsgRunThisUmkreisSucheInCompanyDetailView)
                        Exit Sub
                    End If
                Case ActGlobal.ActRegion.Opportunity
                    If ActGlobal.getCurrentActView(oActApp) = ActGlobal.ActView.OpportunityDetailView Then
                        oActME = oActApp.ApplicationState.CurrentOpportunity
                    Else
                        MsgBox(ResUmkreisSuche.MsgRunThisUmkreisSucheInOpportunityDetailView)
                        Exit Sub
                    End If
                Case Else
                    MsgBox(ResUmkreisSuche.MsgUnknownViewPleaseCheckConfiguration)
                    Exit Sub
            End Select

            oField1 = New Fields.ActField(oActApp)
            oField2 = New Fields.ActField(oActApp)

            ' Resolves the configured field names for the region. A failed load shows the error
            ' and clears it so that the field object does not keep a stale error, then stops
            ' before any prompt is shown.
            oField1.loadFieldByName(_oActRegion, _sFieldPLZ)
            If oField1.ErrorManager.HasAnError Then
                MsgBox(oField1.ErrorManager.ErrorMessage)
                oField1.ErrorManager.ClearError()
                Exit Sub
            End If
            oField2.loadFieldByName(_oActRegion, _sFieldLand)
            If oField2.ErrorManager.HasAnError Then
                MsgBox(oField2.ErrorManager.ErrorMessage)
                oField2.ErrorManager.ClearError()
                Exit Sub
            End If

            ' The record's current values become the defaults in the prompts that follow.
            sValidatePLZ = oField1.getValue(oActME)
            sValidateLand = oField2.getValue(oActME)

            sUmkreis = "10"

            ' InputBox returns an empty string both when the user cancels and when the box is left
            ' blank. Each prompt therefore treats an empty answer as an abort.
            sValidatePLZ = InputBox(ResUmkreisSuche.TxtZIPCode, ResUmkreisSuche.TxtInputZIPCode, sValidatePLZ)
            If sValidatePLZ = String.Empty Then
                Exit Sub
            End If
            sValidateLand = InputBox(ResUmkreisSuche.TxtCountry, ResUmkreisSuche.TxtInputCountry, sValidateLand)
            If sValidateLand = String.Empty Then
                Exit Sub
            End If
            ' The radius prompt is pre-filled with 10 and is read as kilometres.
            sUmkreis = InputBox(ResUmkreisSuche.TxtAreaInKM, ResUmkreisSuche.TxtInputArea, sUmkreis)
            If sUmkreis = String.Empty Then
                Exit Sub
            End If

            'Werte konvertieren
            If Not Double.TryParse(sUmkreis, Globalization.NumberStyles.Any, Globalization.CultureInfo.CurrentCulture, dUmkreis) Then
                ' A radius that cannot be parsed in the user's culture ends the run without a
                ' message. For example, 7,5 parses as 7.5 under a German culture.
                Exit Sub
            End If

            ' The bounds are inclusive. A radius of 3 or 1000 is accepted, while 2.5 or 1001 is
            ' rejected with an information message.
            If dUmkreis < 3 Or dUmkreis > 1000 Then
                MsgBox(ResUmkreisSuche.MsgValueMustBetweenMinAndMax, MsgBoxStyle.Information, sSenderName)
                Exit Sub
            End If

            ' Starts on the local file database. The flag becomes True only after the user agrees
            ' to the server fallback and that connection succeeds.
            oUseSQLDatabase = False

            ' Single quotes are doubled so that a value containing an apostrophe stays inside its
            ' SQL string literal.
            Dim sSQL As String = String.Format(sSQL1, sValidatePLZ.Replace("'", "''"), sValidateLand.Replace("'", "''"))
            Try
                oConnection = New System.Data.OleDb.OleDbConnection(sConnection)
                oConnection.Open()
            Catch ex As System.Exception
                ' On an open failure the user sees the error and the connection string, then
                ' chooses Yes to try the server database or No to stop.
                If MsgBox(ResUmkreisSuche.ErrWhileConnectionWithGeoDatabase & vbNewLine & ex.Message & vbNewLine & _
                          "ConnectionString: " & sConnection & vbNewLine & ResUmkreisSuche.MsgTryToConnectToSQLGeoDatabase, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, sSenderName) = MsgBoxResult.No Then
                    Exit Sub
                End If
                ' Connects to the database named geodata on the host the framework is currently
                ' using. A connection error stops the run.
                oACTSQLConnection = New Patch.ACTDB.ACTSQLConnection(Nothing)
                oACTSQLConnection.Connect(oActApp.ActFramework.CurrentHost, "geodata")
                If oACTSQLConnection.HasAnError Then
                    MsgBox(oACTSQLConnection.ErrorMessage)
                    Exit Sub
                End If
                oUseSQLDatabase = True
            End Try
            ' Both branches leave oDataReader holding the centre-lookup result. The rest of the
            ' method works through the IDataReader interface and does not depend on which source
            ' answered.
            If oUseSQLDatabase Then
                oDataReader = oACTSQLConnection.SQLQuery(sSQL)
                If oACTSQLConnection.HasAnError Then
                    MsgBox(oACTSQLConnection.ErrorMessage)
                    Exit Sub
                End If
            Else
                Dim oCmd As System.Data.OleDb.OleDbCommand
                Dim oReader As System.Data.OleDb.OleDbDataReader
                Try
                    oCmd = New System.Data.OleDb.OleDbCommand(sSQL, oConnection)
                    oReader = oCmd.ExecuteReader()
                Catch ex As System.Exception
                    MsgBox(ResUmkreisSuche.ErrWhileExcecutingQueryInGeoDatabase & vbNewLine & ex.Message, MsgBoxStyle.Exclamation, sSenderName)
                    Exit Sub
                End Try
                ' HasRows lets the file path report a missing code before reading any rows. The
                ' server path relies on the row count that is checked further down.
                If Not oReader.HasRows Then
                    MsgBox(String.Format(ResUmkreisSuche.MsgCouldNotFindCoordinatesForZIPAndCountry, sValidatePLZ, sValidateLand), MsgBoxStyle.Information, sSenderName)
                    Exit Sub
                End If
                oDataReader = oReader
            End If

            ' Every row overwrites sLaenge and sBreite, so the coordinates that are used come from
            ' the last row returned. The counter exists only to detect an empty result.
            Dim iAnzahlGefunden As Integer = 0
            While oDataReader.Read
                sLaenge = oDataReader.GetString(0)
                sBreite = oDataReader.GetString(1)
                iAnzahlGefunden = iAnzahlGefunden + 1
            End While
            If iAnzahlGefunden = 0 Then
                MsgBox(String.Format(ResUmkreisSuche.MsgCouldNotFindCoordinatesForZIPAndCountry, sValidatePLZ, sValidateLand), MsgBoxStyle.Information, sSenderName)
                Exit Sub
            End If

            'Umwandeln
            Dim oNFI As Globalization.NumberFormatInfo = Globalization.CultureInfo.CreateSpecificCulture("").NumberFormat
            ' Forcing the decimal separator to a period makes the stored coordinates parse the
            ' same way under any user culture. The same format info is used later to write the
            ' bounds, so both directions agree.
            oNFI.NumberDecimalSeparator = "."


            Dim dlaenge As Double
            ' A coordinate that does not parse shows the raw text and stops the run.
            If Not Double.TryParse(sLaenge, Globalization.NumberStyles.Any, oNFI, dlaenge) Then
                MsgBox(String.Format("Falscher Laengenwert '{0}'.", sLaenge), MsgBoxStyle.Exclamation, sSenderName)
                Exit Sub
            End If
            Dim dbreite As Double
            If Not Double.TryParse(sBreite, Globalization.NumberStyles.Any, oNFI, dbreite) Then
                MsgBox(String.Format("Falscher Breitenwert '{0}'.", sBreite), MsgBoxStyle.Exclamation, sSenderName)
                Exit Sub
            End If

            ' The trigonometry below works in radians, so both coordinates are converted from
            ' degrees first.
            Dim laengeR As Double = dlaenge * Math.PI / 180
            Dim breiteR As Double = dbreite * Math.PI / 180
            ' Converts kilometres to metres to match the unit of D.
            Dim rkm As Double = dUmkreis * 1000

            Dim laenge1R As Double
            Dim laenge2R As Double
            Dim breite1R As Double
            Dim breite2R As Double

            'Breitengrad-Kreisumfänge (nicht ganz genau)
            '90° = 0
            ' 0° = Umfang Äquator
            '-90° = 0

            laenge1R = laengeR - (rkm / (D * Math.Cos(breiteR)))
            ' The longitude half-width is rkm divided by D times cos(latitude), because circles of
            ' latitude shrink toward the poles. For example, with 10 km at latitude 50°, rkm/D is
            ' about 0.0015679 rad, which is 0.0898°. Dividing by cos 50° (0.6428) gives about
            ' 0.1397°, so the box spans longitude ± 0.1397. Near ±90° the cosine approaches zero
            ' and the span grows without bound.
            laenge2R = laengeR + (rkm / (D * Math.Cos(breiteR)))
            ' The latitude half-width does not depend on position. For 10 km, 10000 / 6378137
            ' gives about 0.0015679 rad, which is ± 0.0898° around the centre latitude.
            breite1R = breiteR - (rkm / D)
            breite2R = breiteR + (rkm / D)

            'in Grad umrechnen
            Dim laenge1 As Double = laenge1R * 180 / Math.PI
            Dim laenge2 As Double = laenge2R * 180 / Math.PI
            Dim breite1 As Double = breite1R * 180 / Math.PI
            Dim breite2 As Double = breite2R * 180 / Math.PI

            ' The format 00.00000 gives at least two integer digits and exactly five decimals with
            ' a period. For example, 8.5 becomes 08.50000 and -0.1 becomes -00.10000.
            Dim sLaenge1 As String = laenge1.ToString("00.00000", oNFI)
            Dim sLaenge2 As String = laenge2.ToString("00.00000", oNFI)
            Dim sBreite1 As String = breite1.ToString("00.00000", oNFI)
            Dim sBreite2 As String = breite2.ToString("00.00000", oNFI)

            ' The reader is closed before the second command runs. An OLE DB connection cannot
            ' execute a new command while a data reader is still open on it.
            oDataReader.Close()
            sSQL = String.Format(sSQL2, sLaenge1, sLaenge2, sBreite1, sBreite2)
            Try
                ' Puts the box query on the clipboard. If the clipboard is unavailable, the
                ' exception text is shown but the search continues.
                Clipboard.SetText(sSQL)
            Catch ex As System.Exception
                MsgBox(ex.ToString)
            End Try

            ' The server path connects again before the box query is sent. Any error from that
            ' connection or from the query stops the run.
            If oUseSQLDatabase Then
                oACTSQLConnection.Connect(oActApp.ActFramework.CurrentHost, "geodata")
                If oACTSQLConnection.HasAnError Then
                    MsgBox(oACTSQLConnection.ErrorMessage)
                    Exit Sub
                End If
                oDataReader = oACTSQLConnection.SQLQuery(sSQL)
                If oACTSQLConnection.HasAnError Then
                    MsgBox(oACTSQLConnection.ErrorMessage)
                    Exit Sub
                End If
            Else
                Dim oCmd As System.Data.OleDb.OleDbCommand
                Dim oReader As System.Data.OleDb.OleDbDataReader
                Try
                    oCmd = New System.Data.OleDb.OleDbCommand(sSQL, oConnection)
                    oReader = oCmd.ExecuteReader()
                Catch ex As System.Exception
                    MsgBox(ResUmkreisSuche.ErrWhileExcecutingQueryInGeoDatabase & vbNewLine & ex.Message, MsgBoxStyle.Exclamation, sSenderName)
                    Exit Sub
                End Try
                If Not oReader.HasRows Then
                    MsgBox(String.Format(ResUmkreisSuche.MsgNoZIPCodesFoundInTheArea, sValidatePLZ, sValidateLand), MsgBoxStyle.Information, sSenderName)
                    Exit Sub
                End If

                oDataReader = oReader
            End If

            ' The counter is reset so that it numbers the box-query rows, starting at 1, in sText
            ' and in the loop.
            Dim sText As String = String.Empty
            iAnzahlGefunden = 0

            'PLZ-Suche
            If oField1.Descriptor Is Nothing Then
                MsgBox(String.Format(ResUmkreisSuche.ErrCouldNotFindACTField, _sFieldPLZ), MsgBoxStyle.Information, sSenderName)
                Exit Sub
            End If
            ' Both field descriptors are checked after the geodata queries. A missing descriptor
            ' therefore stops the run only after both of those queries have already been made.
            Dim oCriteria0 As Act.Framework.Lookups.CriteriaColumn = oField1.getCriteriaColumn

            'Land suchen
            If oField2.Descriptor Is Nothing Then
                MsgBox(String.Format(ResUmkreisSuche.ErrCouldNotFindACTField, _sFieldLand), MsgBoxStyle.Information, sSenderName)
                Exit Sub
            End If
            Dim oCriteria1 As Act.Framework.Lookups.CriteriaColumn = oField2.getCriteriaColumn

            ' Collects the IDs of matching records across all found codes. A record can be added
            ' once for each code and country pair it matches.
            oAdaptedMEs = New ArrayList
            While oDataReader.Read
                iAnzahlGefunden = iAnzahlGefunden + 1
                Try
                    ' Each box row provides a code in column 0 and a country in column 1. These
                    ' drive both the progress labels and the lookup criteria.
                    sText = String.Format("{0}. {1} {2} ", iAnzahlGefunden, oDataReader.GetString(0), oDataReader.GetString(1)) & vbNewLine

                    sFoundPLZ = oDataReader.GetString(0)
                    sFoundLand = oDataReader.GetString(1)

                    oFrmStatus.lblInfo1.Text = String.Format(ResUmkreisSuche.TxtValidatingZIPCode, sFoundPLZ) & vbNewLine & String.Format(ResUmkreisSuche.TxtInTheCountry, sFoundLand)
                    oFrmStatus.lblInfo2.Text = String.Format(ResUmkreisSuche.TxtFoundUntilNow, ActGlobal.getRegionName(_oActRegion, True), oAdaptedMEs.Count)
                    ' Pumping the message queue lets the labels repaint and lets a click on the
                    ' form's cancel control run Cancel, which is checked immediately afterwards.
                    Application.DoEvents()
                    Application.DoEvents()

                    ' Cancelling leaves the loop but still publishes the IDs collected so far.
                    If _Cancel Then
                        Exit While
                    End If

                Catch ex As System.Exception
                    MsgBox(ResUmkreisSuche.ErrWhileReeadingDataFromGeoDatabase & vbNewLine & ex.ToString)
                    Exit While
                End Try

                Try
                    ' The record's code field must begin with the found code, and its country
                    ' field must equal the found country. For example, a found code 12345 matches
                    ' a stored value 12345-6.
                    oCriteria(0) = New Act.Framework.Lookups.Criteria(Lookups.LogicalOperator.And, Nothing, Nothing, oCriteria0, Lookups.OperatorEnum.BeginsWith, sFoundPLZ)
                    oCriteria(1) = New Act.Framework.Lookups.Criteria(Lookups.LogicalOperator.None, Nothing, Nothing, oCriteria1, Lookups.OperatorEnum.Equal, sFoundLand)
                Catch ex As System.Exception
                    MsgBox(ResUmkreisSuche.ErrWhileCreatingFilterCriteria & vbNewLine & ex.ToString)
                    Exit While
                End Try

                ' Each region runs its own replace-style lookup with the same two criteria, and
                ' appends the resulting IDs. Any exception ends the loop and keeps what was
                ' gathered before it.
                Select Case _oActRegion
                    Case ActGlobal.ActRegion.Contact
                        Dim oContactLookup As Lookups.ContactLookup
                        Dim oContacts As Contacts.ContactList
                        Try
                            oContactLookup = oActApp.ActFramework.Lookups.LookupContactsReplace(oCriteria, True, True)
                            oContacts = oContactLookup.GetContacts(Nothing)
                        Catch ex As System.Exception
                            MsgBox(String.Format(ResUmkreisSuche.ErrWhileSearchingContactsWithZipCodeAndCountry, sFoundPLZ, sFoundLand) & vbNewLine & ex.Message, MsgBoxStyle.Exclamation, sSenderName)
                            Exit While
                        End Try

                        ' A Count of zero adds nothing. Each ID is appended in the order the
                        ' lookup returns the records.
                        If oContacts.Count > 0 Then
                            For i As Integer = 0 To oContacts.Count - 1
                                oAdaptedMEs.Add(oContacts(i).ID)
                            Next
                        End If

                    Case ActGlobal.ActRegion.Group
                        Dim oGroupLookup As Lookups.GroupLookup
                        Dim oGroups As Groups.GroupList
                        Try
                            oGroupLookup = oActApp.ActFramework.Lookups.LookupGroupsReplace(oCriteria)
                            oGroups = oGroupLookup.GetGroups(Nothing)
                        Catch ex As System.Exception
                            MsgBox(String.Format(ResUmkreisSuche.ErrWhileSearchingGroupsWithZipCodeAndCountry, sFoundPLZ, sFoundLand) & vbNewLine & ex.Message, MsgBoxStyle.Exclamation, sSenderName)
                            Exit While
                        End Try

                        If oGroups.Count > 0 Then
                            For i As Integer = 0 To oGroups.Count - 1
                                oAdaptedMEs.Add(oGroups(i).ID)
                            Next
                        End If

                    Case ActGlobal.ActRegion.Company
                        Dim oCompanyLookup As Lookups.CompanyLookup
                        Dim oCompanies As Companies.CompanyList
                        Try
                            oCompanyLookup = oActApp.ActFramework.Lookups.LookupCompaniesReplace(oCriteria)
                            oCompanies = oCompanyLookup.GetCompanies(Nothing)
                        Catch ex As System.Exception
                            MsgBox(String.Format(ResUmkreisSuche.ErrWhileSearchingCompaniesWithZipCodeAndCountry, sFoundPLZ, sFoundLand) & vbNewLine & ex.Message, MsgBoxStyle.Exclamation, sSenderName)
                            Exit While
                        End Try
                        Try
                            ' Company and opportunity results are checked for Nothing, both as a
                            ' list and per entry, before their IDs are read.
                            If oCompanies IsNot Nothing AndAlso oCompanies.Count > 0 Then
                                For i As Integer = 0 To oCompanies.Count - 1
                                    If oCompanies(i) IsNot Nothing Then
                                        oAdaptedMEs.Add(oCompanies(i).ID)
                                    End If
                                Next
                            End If
                        Catch ex As System.Exception
                            MsgBox("Fehler beim Ermitteln der Firmen-GUID" & vbNewLine & ex.ToString)
                            Exit While
                        End Try

                    Case ActGlobal.ActRegion.Opportunity
                        Dim oOpportunityLookup As Lookups.OpportunityLookup
                        Dim oOpportunities As Opportunities.OpportunityList
                        Try
                            oOpportunityLookup = oActApp.ActFramework.Lookups.LookupOpportunitiesReplace(oCriteria)
                            oOpportunities = oOpportunityLookup.GetOpportunities(Nothing)
                        Catch ex As System.Exception
                            MsgBox(String.Format(ResUmkreisSuche.ErrWhileSearchingOpportunitiesWithZipCodeAndCountry, sFoundPLZ, sFoundLand) & vbNewLine & ex.Message, MsgBoxStyle.Exclamation, sSenderName)
                            Exit While
                        End Try
                        Try
                            If oOpportunities IsNot Nothing AndAlso oOpportunities.Count > 0 Then
                                For i As Integer = 0 To oOpportunities.Count - 1
                                    If oOpportunities(i) IsNot Nothing Then
                                        oAdaptedMEs.Add(oOpportunities(i).ID)
                                    End If
                                Next
                            End If
                        Catch ex As System.Exception
                            MsgBox("Fehler beim Ermitteln der Verkaufschancen-GUID" & vbNewLine & ex.ToString)
                            Exit While
                        End Try

                End Select

            End While

            'Kontakte/Firmen/Gruppen anzeigen
            Select Case _oActRegion
                ' The collected IDs are turned into a Guid array and loaded as the region's
                ' current list. If a current list exists, its sort criteria are reused so that the
                ' new list keeps the user's ordering.
                Case ActGlobal.ActRegion.Contact
                    Dim oContacts As Act.Framework.Contacts.ContactList
                    Try
                        If oActApp.ApplicationState.CurrentContactList Is Nothing Then
                            oContacts = oActApp.ActFramework.Contacts.GetContactsByID(Nothing, oAdaptedMEs.ToArray(GetType(Guid)))
                        Else
                            oContacts = oActApp.ActFramework.Contacts.GetContactsByID(oActApp.ApplicationState.CurrentContactList.SortCriteria, oAdaptedMEs.ToArray(GetType(Guid)))
                        End If
                        If oContacts IsNot Nothing Then
                            ' Contacts are published through SetCurrentContactList, while the
                            ' other regions assign their current-list property directly.
                            oActApp.ApplicationState.SetCurrentContactList(oContacts, Nothing)
                            ' The list view is opened only when there is more than one result.
                            ' With one result or none, the current view stays as it is.
                            If oContacts.Count > 1 Then
                                oActApp.UIContactManager.ShowListView()
                            End If
                            Application.DoEvents()
                            Application.DoEvents()
                            ' The status bar reports the count together with the radius text and
                            ' the code as the user entered them.
                            oActApp.StatusBar.Panels(1).Text = String.Format(ResUmkreisSuche.MsgFoundContactsInTheAreaOfZIPCode, oContacts.Count, sUmkreis, sValidatePLZ)
                        Else
                            oActApp.StatusBar.Panels(1).Text = String.Format(ResUmkreisSuche.MsgFoundNoContacstInTheAreaOfZIPCode, sUmkreis, sValidatePLZ)
                        End If
                    Catch ex As System.Exception
                        MsgBox(ResUmkreisSuche.ErrWhileDisplayingContacts & vbNewLine & ex.ToString)
                    End Try

                Case ActGlobal.ActRegion.Group
                    Dim oGroups As Act.Framework.Groups.GroupList
                    Try
                        If oActApp.ApplicationState.CurrentGroupList Is Nothing Then
                            oGroups = oActApp.ActFramework.Groups.GetGroupsByID(Nothing, oAdaptedMEs.ToArray(GetType(Guid)))
                        Else
                            oGroups = oActApp.ActFramework.Groups.GetGroupsByID(oActApp.ApplicationState.CurrentGroupList.SortCriteria, oAdaptedMEs.ToArray(GetType(Guid)))
                        End If
                        If oGroups IsNot Nothing Then
                            oActApp.ApplicationState.CurrentGroupList = oGroups
                            If oGroups.Count > 1 Then
                                oActApp.UIGroupManager.ShowListView()
                            End If
                            Application.DoEvents()
                            Application.DoEvents()
                            oActApp.StatusBar.Panels(1).Text = String.Format(ResUmkreisSuche.MsgFoundGroupsInTheAreaOfZIPCode, oGroups.Count, sUmkreis, sValidatePLZ)
                        Else
                            oActApp.StatusBar.Panels(1).Text = String.Format(ResUmkreisSuche.MsgFoundNoGroupsInTheAreaOfZIPCode, sUmkreis, sValidatePLZ)
                        End If
                    Catch ex As System.Exception
                        MsgBox(ResUmkreisSuche.ErrWhileDisplayingGroups & vbNewLine & ex.ToString)
                    End Try

                Case ActGlobal.ActRegion.Company
                    Dim oCompanies As Act.Framework.Companies.CompanyList
                    Try
                        If oActApp.ApplicationState.CurrentCompanyList Is Nothing Then
                            oCompanies = oActApp.ActFramework.Companies.GetCompaniesByID(Nothing, oAdaptedMEs.ToArray(GetType(Guid)))
                        Else
                            oCompanies = oActApp.ActFramework.Companies.GetCompaniesByID(oActApp.ApplicationState.CurrentCompanyList.SortCriteria, oAdaptedMEs.ToArray(GetType(Guid)))
                        End If
                        If oCompanies IsNot Nothing Then
                            oActApp.ApplicationState.CurrentCompanyList = oCompanies
                            If oCompanies.Count > 1 Then
                                oActApp.UICompanyManager.ShowListView()
                            End If
                            Application.DoEvents()
                            Application.DoEvents()
                            oActApp.StatusBar.Panels(1).Text = String.Format(ResUmkreisSuche.MsgFoundCompaniesInTheAreaOfZIPCode, oCompanies.Count, sUmkreis, sValidatePLZ)
                        Else
                            oActApp.StatusBar.Panels(1).Text = String.Format(ResUmkreisSuche.MsgFoundNoCompaniesInTheAreaOfZIPCode, sUmkreis, sValidatePLZ)
                        End If
                    Catch ex As System.Exception
                        MsgBox(ResUmkreisSuche.ErrWhileDisplayingCompanies & vbNewLine & ex.ToString)
                    End Try

                Case ActGlobal.ActRegion.Opportunity
                    Dim oOpportunities As Act.Framework.Opportunities.OpportunityList
                    Try
                        If oActApp.ApplicationState.CurrentOpportunities Is Nothing Then
                            oOpportunities = oActApp.ActFramework.Opportunities.GetOpportunitiesByID(Nothing, oAdaptedMEs.ToArray(GetType(Guid)))
                        Else
                            oOpportunities = oActApp.ActFramework.Opportunities.GetOpportunitiesByID(oActApp.ApplicationState.CurrentOpportunities.SortCriteria, oAdaptedMEs.ToArray(GetType(Guid)))
                        End If
                        If oOpportunities IsNot Nothing Then
                            oActApp.ApplicationState.CurrentOpportunities = oOpportunities
                            If oOpportunities.Count > 1 Then
                                oActApp.UIOpportunityManager.ShowListView()
                            End If
                            Application.DoEvents()
                            Application.DoEvents()
                            oActApp.StatusBar.Panels(1).Text = String.Format(ResUmkreisSuche.MsgFoundOpportunitiesInTheAreaOfZIPCode, oOpportunities.Count, sUmkreis, sValidatePLZ)
                        Else
                            oActApp.StatusBar.Panels(1).Text = String.Format(ResUmkreisSuche.MsgFoundNoOpportunitiesInTheAreaOfZIPCode, sUmkreis, sValidatePLZ)
                        End If
                    Catch ex As System.Exception
                        MsgBox(ResUmkreisSuche.ErrWhileDisplayingOpportunities & vbNewLine & ex.ToString)
                    End Try
            End Select

        Catch ex As System.Exception
            ' Catches anything not handled by the inner Try blocks and shows its full text. The
            ' Finally block below still runs afterwards.
            MsgBox("Fehler in UmkreisSucheClass.runUmkreisSuche_Start()" & vbNewLine & vbNewLine & ex.ToString)
        Finally
            'Datenbank trennen
            If oACTSQLConnection IsNot Nothing Then
                ' The server connection is released on every exit from the handler, including
                ' early Exit Sub and exceptions.
                oACTSQLConnection.Disconnect()
            End If
            If oConnection IsNot Nothing Then
                ' The file connection is closed and the variable is cleared. This also happens
                ' when the open attempt itself failed and the code fell back to the server.
                oConnection.Close()
                oConnection = Nothing
            End If
        End Try
    End Sub
#End Region
End Class
End Namespace
