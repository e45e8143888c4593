''' <summary>
''' Wraps a TAPIEx telephony control so the program can list telephone lines, open one by name,
''' place and control calls, and turn the control's call events into one CallEvent keyed by a Guid
''' per call. The constructor loads the country list from TAPI, the current dialling location, and
''' area codes from areacode.mdb beside the executable. Any failure is stored through SetError
''' rather than thrown, so callers check the error state after New. Activate must succeed before the
''' call methods work. It sets m_oLine, whose calls GetTapiCallFromCallID searches by the Guid that
''' OnNewCall stores in each call's User_Data3.
''' </summary>
Public Class TapiManager
    Inherits BaseErrorMessage

#Region "private member"

    ''' <summary>
    ''' Every TAPI event handler below is attached through this WithEvents field. It is created once
    ''' in the constructor and stays Nothing if that creation fails; ShowProperties, ShowInfos,
    ''' Activate and the call lookup test for that and quietly do nothing.
    ''' </summary>
    Private WithEvents m_Tapi As TAPIEx.TAPIExCtl
    ''' <summary>
    ''' The line chosen by Activate. Call lookups search only this line's Calls, and CanHoldCall and
    ''' CanBlindTransferCall read its capabilities. Activate assigns it for each line it inspects,
    ''' so after a search with no match it refers to the last line in the list. Deactivate leaves it
    ''' in place.
    ''' </summary>
    Private m_oLine As TAPIEx.TAPILine
    ''' <summary>
    ''' True only after Activate has opened a line, and False again after Deactivate. Every call
    ''' method refuses to work and sets PleaseActivateTapiManager while it is False.
    ''' </summary>
    Private m_IsActive As Boolean
    Private m_Res As TapiManagerRes

    ''' <summary>
    ''' The device name exactly as the caller passed it to Activate, not the line's own spelling.
    ''' Deactivate empties it.
    ''' </summary>
    Private m_sDeviceName As String

    ''' <summary>
    ''' Countries built from TAPI in the constructor, then given their areas from the database. Code
    ''' below reads it both by country-code string and by integer position.
    ''' </summary>
    Private m_Countries As CountryList

    ''' <summary>
    ''' Name and code of the country of the current TAPI dialling location. Both stay empty when no
    ''' location matches CurrentLocationID.
    ''' </summary>
    Private m_sCurrentCountry As String
    Private m_sCurrentCountryCode As String

    ''' <summary>
    ''' Filled from the location's LocationName and CityCode. GetParsedNumberForCall compares parsed
    ''' numbers against the area code.
    ''' </summary>
    Private m_sCurrentArea As String
    Private m_sCurrentAreaCode As String

    ''' <summary>
    ''' Re-entrancy guard. Only OnNewCall sets it True, for the span of its own RaiseEvent. Every
    ''' handler returns at once while it is True, so TAPI events that arrive while a listener is
    ''' still handling a new call are dropped. Several handlers also set it False when they end.
    ''' </summary>
    Private m_bEventIsRunning As Boolean

    ''' <summary>
    ''' Access codes of the current location. They are put in front of local and long-distance
    ''' numbers unless the configuration supplies its own dial prefix.
    ''' </summary>
    Private m_sCurrentLocalAccessCode As String
    Private m_sCurrentLongDistanceAccessCode As String

    ''' <summary>
    ''' Jet OLE DB connection string; {0} is replaced with the full path of areacode.mdb.
    ''' </summary>
    Private cConnectionStringMask As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0};"

#End Region
#Region "Init"

    ''' <summary>
    ''' The steps run in a fixed order, because each one needs the result of the one before. First
    ''' the control is created, then the country list is read from it. The current location needs
    ''' that list to turn a code into a name, and the area lists are attached to its entries. Every
    ''' failure records an error and jumps to Leave, so the object can exist half-initialised, for
    ''' example with m_Countries still Nothing.
    ''' </summary>
    <CLSCompliant(False)> Public Sub New()
        MyBase.New()

        Dim sQuery As String = String.Empty
        Dim cConnectionCountry As OleDb.OleDbConnection = Nothing
        Dim cConnectionArea As OleDb.OleDbConnection = Nothing
        Dim cCommand As OleDb.OleDbCommand = Nothing
        Dim cCommandArea As OleDb.OleDbCommand = Nothing
        Dim cReaderCountryCode As OleDb.OleDbDataReader = Nothing
        Dim cReaderAreaCode As OleDb.OleDbDataReader = Nothing

        m_IsActive = False

        ' Clears any earlier error state, so that after New the error state reflects only this
        ' construction.
        Me.ClearError()

        m_sDeviceName = String.Empty
        m_bEventIsRunning = False

        ' Progress appears only when the splash screen exists; see PrintStatus.
        Me.PrintStatus(TapiManagerRes.InitializeTapiManager)
        'TapiManager __________________________________________________________
        Try
            ' If creation fails, m_Tapi stays Nothing and the methods that check for it do nothing
            ' later on.
            m_Tapi = New TAPIEx.TAPIExCtl
        Catch ex As Exception
            Me.SetError(ex, TapiManagerRes.ErrorUnableToCreateTapiManager)
            GoTo Leave
        End Try
        Try
            With m_Tapi
                .AboutUserName = "Sample User"
                .AboutSerialNumber = "YOUR-SERIAL-NUMBER"
                ' A log file is written only when logging is configured and the process runs as
                ' administrator. A non-administrator is told so in a message box and runs without
                ' logging.
                If g_Configuration.Tapi.EnableLogging Then
                    If IsUserAdmin() Then
                        .WriteLogFile = True
                    Else
                        MsgBox(TapiManagerRes.ToCreateTheTAPILogFileTheProgrammMustBeStartedAsAnAdministrator, _
                            MsgBoxStyle.OkOnly Or MsgBoxStyle.Information)
                        .WriteLogFile = False
                    End If
                Else
                    .WriteLogFile = False
                End If
                ' Called after WriteLogFile is set, so the logging choice is already in place when
                ' the control starts. On failure, the control's ErrString is added to the stored
                ' error.
                .initialize()
            End With
        Catch ex As Exception
            Me.SetError(ex, TapiManagerRes.CantInitializeTapiInterface, m_Tapi.ErrString)
            GoTo Leave
        End Try

        'Country List _________________________________________________________
        Me.PrintStatus(TapiManagerRes.InitializeCountryList)
        Try
            m_Countries = New CountryList
            Dim i As Integer
            ' Each country code is stored as a string, the key form that GetCountryFromCode,
            ' GetAreaFromCode and the database loop use for lookups.
            For i = 0 To m_Tapi.NumberOfCountries - 1
                m_Countries.Add(New CountryItem(m_Tapi.GetCountryName(i), _
                    m_Tapi.GetCountryCode(i).ToString))

                ' Progress is updated on every tenth country. With 240 countries the bar gets
                ' Maximum 239 and the values 0, 10, 20 and so on up to 230.
                If i Mod 10 = 0 Then
                    Me.PrintStatus(TapiManagerRes.InitializeCountryList, i, m_Tapi.NumberOfCountries - 1)
                End If
            Next
        Catch ex As Exception
            Me.SetError(ex, TapiManagerRes.ErrorWhileInitCountryList)
            GoTo Leave
        End Try

        'Set Default __________________________________________________________
        m_sCurrentCountry = String.Empty
        m_sCurrentCountryCode = String.Empty
        m_sCurrentArea = String.Empty
        m_sCurrentAreaCode = String.Empty
        m_sCurrentLocalAccessCode = String.Empty
        m_sCurrentLongDistanceAccessCode = String.Empty

        Dim bSearched As Boolean

        Try
            bSearched = False
            ' Looks for the location whose PermanentLocationID equals the control's
            ' CurrentLocationID and copies its country, city code and access codes. The loop stops
            ' at the first match.
            For Each oLocationInfo As TAPIEx.LocationInfo In CType(m_Tapi.Locations, TAPIEx.IEnumLocation)
                If oLocationInfo.PermanentLocationID = m_Tapi.CurrentLocationID Then
                    m_sCurrentCountry = m_Countries(oLocationInfo.CountryCode.ToString).Name
                    m_sCurrentCountryCode = oLocationInfo.CountryCode.ToString
                    m_sCurrentArea = oLocationInfo.LocationName
                    m_sCurrentAreaCode = oLocationInfo.CityCode
                    m_sCurrentLocalAccessCode = oLocationInfo.LocalAccessCode
                    m_sCurrentLongDistanceAccessCode = oLocationInfo.LongDistanceAccessCode
                    bSearched = True
                    Exit For
                End If
            Next
        Catch ex As Exception
            ' An exception while enumerating locations or looking up the country aborts
            ' construction, and the area lists are never loaded.
            Me.SetError(ex, TapiManagerRes.CantGetTelephonyRegionSettings & vbNewLine & TapiManagerRes.PleaseCheckYourWindowsDialOptions)
            GoTo Leave
        End Try

        ' No location matched the current ID, so the Windows dialling settings give no usable
        ' region. The area loading is skipped.
        If bSearched = False Then
            Me.SetError(TapiManagerRes.CantGetTelephonyRegionSettings & vbNewLine & TapiManagerRes.PleaseCheckYourWindowsDialOptions)
            GoTo Leave
        End If

        'Area Code List _______________________________________________________
        Dim lNumber As Integer
        Dim lCounter As Integer
        Dim sDBPath As String

        Me.PrintStatus(TapiManagerRes.InitializeAreasList)

        ' The database is always looked for in the directory of the running executable, under the
        ' fixed file name areacode.mdb.
        sDBPath = IO.Path.GetDirectoryName(Application.ExecutablePath) & "\areacode.mdb"

        ' Two connections to the same file: the country-code reader stays open for the whole loop
        ' below, so the per-country area queries run on the second connection.
        Try
            cConnectionCountry = New OleDb.OleDbConnection()
            cConnectionCountry.ConnectionString = String.Format(cConnectionStringMask, sDBPath)
            cConnectionCountry.Open()

            cConnectionArea = New OleDb.OleDbConnection()
            cConnectionArea.ConnectionString = String.Format(cConnectionStringMask, sDBPath)
            cConnectionArea.Open()
        Catch ex As Exception
            Me.SetError(ex, TapiManagerRes.CantCreateDatabaseConnection, sDBPath)
            GoTo Leave
        End Try

        Try
            ' The count is used only as the progress bar maximum for the area loop.
            sQuery = "SELECT Count(CountryCode) AS CountCountryCode FROM CountryList"
            cCommand = New OleDb.OleDbCommand(sQuery, cConnectionCountry)
            cReaderCountryCode = cCommand.ExecuteReader()
        Catch ex As Exception
            Me.SetError(ex, TapiManagerRes.CantExcuteQueryInDatabase, sQuery, sDBPath)
            GoTo Leave
        End Try

        ' Reads the single row of the count query; column 0 is the number of countries in
        ' CountryList.
        cReaderCountryCode.Read()
        lNumber = CInt(cReaderCountryCode.GetValue(0))
        cReaderCountryCode.Close()

        Try
            sQuery = "Select CountryCode From CountryList"
            cCommand = New OleDb.OleDbCommand(sQuery, cConnectionCountry)
            cReaderCountryCode = cCommand.ExecuteReader()
        Catch ex As Exception
            Me.SetError(ex, TapiManagerRes.CantExcuteQueryInDatabase, sQuery, sDBPath)
            GoTo Leave
        End Try
        ' An empty CountryList table counts as an error, so no country gets an area list.
        If cReaderCountryCode.HasRows = False Then
            Me.SetError(TapiManagerRes.NoRecordInDatabaseQuery, sQuery, sDBPath)
            GoTo Leave
        Else
            lCounter = 0
            While cReaderCountryCode.Read = True

                ' lCounter runs from 1 up to lNumber and drives the progress bar, with the current
                ' code shown in parentheses.
                lCounter += 1
                Me.PrintStatus(TapiManagerRes.InitializeAreasList & " (" & cReaderCountryCode.Item(0).ToString & ")", lCounter, lNumber)

                Try
                    ' Each country has its own table named after its code. The name is
                    ' bracket-quoted, and any "]" in it is doubled, so code 49 queries the table
                    ' [49].
                    sQuery = "Select Code, Area From [" & cReaderCountryCode.Item(0).ToString.Replace("]", "]]") & "]"
                    cCommandArea = New OleDb.OleDbCommand(sQuery, cConnectionArea)
                    cReaderAreaCode = cCommandArea.ExecuteReader()
                Catch ex As Exception
                    Me.SetError(ex, TapiManagerRes.CantExcuteQueryInDatabase, sQuery, sDBPath)
                    ' A failing table query records the error and leaves the loop. The remaining
                    ' countries get no areas, and execution falls through to the cleanup at Leave.
                    Exit While
                End Try

                ' Areas are added only when the table has rows and the code also exists among the
                ' TAPI countries. Column 0 is the area code and column 1 its name.
                If cReaderAreaCode.HasRows = True Then
                    Dim COuntry As CountryItem
                    COuntry = m_Countries(cReaderCountryCode.Item(0).ToString)
                    If Not COuntry Is Nothing Then
                        While cReaderAreaCode.Read = True
                            COuntry.AddArea(cReaderAreaCode.Item(0).ToString, cReaderAreaCode.Item(1).ToString)
                        End While
                    End If
                End If

                ' Closed on every pass, because the next ExecuteReader on the same connection
                ' needs the previous reader to be finished.
                cReaderAreaCode.Close()
            End While
        End If

' Reached on success and on every failure. Each object is tested for Nothing, because a failure
' can happen before it was created.
Leave:

        If cReaderAreaCode Is Nothing = False Then
            cReaderAreaCode.Close()
            cReaderAreaCode = Nothing
        End If

        cCommandArea = Nothing

        If cReaderCountryCode Is Nothing = False Then
            cReaderCountryCode.Close()
            cReaderCountryCode = Nothing
        End If

        cCommand = Nothing

        If cConnectionCountry Is Nothing = False Then
            cConnectionCountry.Close()
            cConnectionCountry = Nothing
        End If
        If cConnectionArea Is Nothing = False Then
            cConnectionArea.Close()
            cConnectionArea = Nothing
        End If

    End Sub

#End Region
    ''' <summary>
    ''' Gives the full path of TAPIEx_log.txt in the startup directory only when that file exists.
    ''' Otherwise it returns an empty string, and any exception from the check is recorded as an
    ''' error.
    ''' </summary>
    Public ReadOnly Property LogFile() As String
        Get
            Dim sFilePath As String = Application.StartupPath & "\TAPIEx_log.txt"
            Try
                If IO.File.Exists(sFilePath) Then
                    Return sFilePath
                End If
            Catch ex As Exception
                Me.SetError(ex.Message)
            End Try
            Return ""
        End Get
    End Property

    Public ReadOnly Property CurrentCountry() As String
        Get
            Return m_sCurrentCountry
        End Get
    End Property
    Public ReadOnly Property CurrentCountryCode() As String
        Get
            Return m_sCurrentCountryCode
        End Get
    End Property
    Public ReadOnly Property CurrentArea() As String
        Get
            Return m_sCurrentArea
        End Get
    End Property
    Public ReadOnly Property CurrentAreaCode() As String
        Get
            Return m_sCurrentAreaCode
        End Get
    End Property

    Public ReadOnly Property CountryCodeList() As String
        Get
            Return m_Countries.ToString
        End Get
    End Property

    ''' <summary>
    ''' Finds the country code at the start of Number by lengthening a prefix until exactly one
    ''' known code starts with it. If the code list is missing, or Number is empty, the result is an
    ''' empty string. At most three prefix lengths are tried.
    ''' </summary>
    Public Function GetCountryCodeFromNumber(ByVal Number As String) As String

        If m_Countries Is Nothing Then Return String.Empty
        Dim i As Integer
        Dim bMatched As Boolean
        Dim bAmbiguous As Boolean
        Dim lCodeListCounter As Integer = m_Countries.Count
        Dim lCodeListIndex As Integer = -1

        ' Prefixes grow by one character each pass: "4", then "49", then "493" for "4930…".
        For j As Integer = 1 To Number.Length
            Dim NumberPart As String = Number.Substring(0, j)
            bMatched = False
            bAmbiguous = False
            For i = 0 To lCodeListCounter - 1
                ' IndexOf(...) = 0 means the listed code begins with the current prefix.
                If m_Countries.Item(i).Code.IndexOf(NumberPart) = 0 Then
                    If bMatched = False Then
                        ' Keeps the first matching position in list order. When a longer prefix
                        ' later matches nothing, this entry is the fallback.
                        lCodeListIndex = i
                        bMatched = True
                    Else
                        bAmbiguous = True
                        Exit For
                    End If
                End If
            Next
            ' Exactly one code matched. It is returned only if Number really starts with the whole
            ' code. With codes "4", "41" and "49", the prefix "4" is ambiguous, and "49" then
            ' matches only "49", so "4930…" gives "49".
            If (bMatched = True) Then
                If bAmbiguous = False Then
                    'Eindeutig!
                    If Number.IndexOf(m_Countries(lCodeListIndex).Code) = 0 Then
                        Return m_Countries(lCodeListIndex).Code
                    Else
                        Return String.Empty
                    End If
                End If
            Else
                ' Nothing matched this prefix, so the first match of the previous, ambiguous round
                ' is tried. With codes "3" and "33" and the number "3512", the prefix "35" matches
                ' nothing, and "3" is returned if it was listed first.
                If bAmbiguous = False Then
                    'Index vorhanden
                    If lCodeListIndex <> -1 Then
                        If Number.IndexOf(m_Countries(lCodeListIndex).Code) = 0 Then
                            Return m_Countries(lCodeListIndex).Code
                        Else
                            Return String.Empty
                        End If
                    End If
                End If
            End If
            ' Gives up after three-digit prefixes and returns an empty string.
            If j = 3 Then
                Return String.Empty
            End If
        Next
        Return String.Empty
    End Function

    ''' <summary>
    ''' Returns the country name for a code, or an empty string when the code is not in the list.
    ''' </summary>
    Public Function GetCountryFromCode(ByVal CountryCode As String) As String
        Dim oItem As CountryItem
        oItem = m_Countries(CountryCode)
        If oItem Is Nothing Then Return String.Empty
        Return oItem.Name
    End Function

    ''' <summary>
    ''' Two lookups: the country by its code, then the area within that country. An unknown country
    ''' or an unknown area gives an empty string.
    ''' </summary>
    Public Function GetAreaFromCode(ByVal CountryCode As String, ByVal AreaCode As String) As String
        Dim oItem As CountryItem

        Dim oArea As AreaItem

        oItem = m_Countries(CountryCode)
        If oItem Is Nothing Then Return String.Empty

        oArea = oItem.Areas(AreaCode)
        If oArea Is Nothing Then Return String.Empty

        Return oArea.Name

    End Function

    ''' <summary>
    ''' Same prefix search as GetCountryCodeFromNumber, but over the area list of the given country.
    ''' It returns an empty string when the country is unknown or has no area list.
    ''' </summary>
    Public Function GetAreaCodeFromNumber(ByVal CountryCode As String, ByVal Number As String) As String
        Dim oItem As CountryItem
        Dim i As Integer
        Dim bMatched As Boolean
        Dim bAmbiguous As Boolean
        Dim lCountryCodeLength As Integer
        Dim lCodeListCounter As Integer
        Dim lCodeListIndex As Integer

        oItem = m_Countries(CountryCode)

        If oItem Is Nothing Then Return ""
        If oItem.HaveAreaList = False Then Return ""

        lCodeListCounter = oItem.Areas.Count
        lCodeListIndex = -1
        ' Despite its name, this limits the area-code prefix length: after six digits the search
        ' stops and returns an empty string.
        lCountryCodeLength = 6
        For j As Integer = 1 To Number.Length
            Dim NumberPart As String = Number.Substring(0, j)
            bMatched = False
            bAmbiguous = False
            For i = 0 To lCodeListCounter - 1
                ' An area code qualifies when it begins with the current prefix of Number.
                If oItem.Areas.Item(i).Code.IndexOf(NumberPart) = 0 Then
                    If bMatched = False Then
                        lCodeListIndex = i
                        bMatched = True
                    Else
                        bAmbiguous = True
                        Exit For
                    End If
                End If
            Next
            If (bMatched = True) Then
                If bAmbiguous = False Then
                    'Eindeutig!
                    If Number.IndexOf(oItem.Areas.Item(lCodeListIndex).Code) = 0 Then
                        Return oItem.Areas.Item(lCodeListIndex).Code
                    Else
                        Return ""
                    End If
                End If
            Else
                If bAmbiguous = False Then
                    'Index vorhanden
                    If lCodeListIndex <> -1 Then
                        ' Fallback to the first area code matched in the previous, ambiguous
                        ' round, when the longer prefix matches none.
                        If Number.IndexOf(oItem.Areas.Item(lCodeListIndex).Code) = 0 Then
                            Return oItem.Areas.Item(lCodeListIndex).Code
                        Else
                            Return ""
                        End If
                    End If
                End If
            End If
            If j = lCountryCodeLength Then
                Return ""
            End If

        Next
        Return ""
    End Function

    ''' <summary>
    ''' Turns a stored number into a dialable string in two steps. First it classifies the number
    ''' and rewrites it with a trunk or international prefix according to sCountryCode. Then it adds
    ''' the access code or configured dial prefix that fits the category. Both arguments must be
    ''' non-null, because their Length is read.
    ''' </summary>
    Public Function GetParsedNumberForCall(ByVal sNumber As String, ByVal sCountryCode As String) As String

        Dim sParsedNumber As String
        Dim iType As DialNumberType

        ' Length decides the first guess: up to four characters is internal, five or six may be
        ' local, seven or more is long distance.
        Select Case sNumber.Length
            Case Is <= 4
                iType = DialNumberType.Intern
                sParsedNumber = sNumber
            Case Is < 7
                ' VB's And binds tighter than Or. So this reads "(no country code, or the same
                ' country as the current location) and the number does not start with 0". For
                ' example, "12345" with code "49", where the current country is "49", is local.
                If (sCountryCode.Length = 0 Or _
                        sCountryCode.Length > 0 And Me.CurrentCountryCode = sCountryCode) _
                        And Not sNumber(0) = "0" Then
                    'Lokal
                    iType = DialNumberType.Local
                    sParsedNumber = sNumber
                Else
                    'Fernbereich
                    iType = DialNumberType.LongDistance
                    'alternativ also auch wieder einfach sNumber verwenden...
                    If sNumber.IndexOf("00") = 0 Then
                        ' A number that already starts with "00" is international and is left as
                        ' it is.
                        sParsedNumber = sNumber
                    Else
                        iType = DialNumberType.LongDistance
                        ' A number with a trunk zero stays unchanged for the home country or when
                        ' no country is given. For a foreign country, 00 and the country code go
                        ' in front.
                        If sNumber.IndexOf("0") = 0 Then
                            If sCountryCode.Length > 0 Then
                                If sCountryCode = Me.CurrentCountryCode Then
                                    sParsedNumber = sNumber
                                Else
                                    Select Case sCountryCode
                                        Case "39"
                                            ' For country code "39" the leading zero is kept:
                                            ' "0612345" becomes "0039" & "0612345".
                                            sParsedNumber = "00" & sCountryCode & sNumber
                                        Case Else
                                            ' Other countries drop the trunk zero: country "33"
                                            ' and "0612345" give "0033612345".
                                            sParsedNumber = "00" & sCountryCode & sNumber.Substring(1)
                                    End Select
                                End If
                            Else
                                'Ohne Landeskennzahl
                                sParsedNumber = sNumber
                            End If
                        Else
                            ' Without a leading zero, a home-country or unknown-country number
                            ' gets "0" in front: "301234567" becomes "0301234567". A foreign
                            ' country gets 00 and its code, with an extra "0" after the code for
                            ' "39".
                            If sCountryCode.Length > 0 Then
                                If sCountryCode = Me.CurrentCountryCode Then
                                    sParsedNumber = "0" & sNumber
                                Else
                                    Select Case sCountryCode
                                        Case "39"
                                            sParsedNumber = "00" & sCountryCode & "0" & sNumber
                                        Case Else
                                            sParsedNumber = "00" & sCountryCode & sNumber
                                    End Select
                                End If
                            Else
                                'Ohne Landeskennzahl
                                sParsedNumber = "0" & sNumber
                            End If
                        End If
                    End If
                End If

            ' Seven or more characters are always treated as long distance here. They follow the
            ' same rewriting rules as the five-to-six-character branch above.
            Case Else
                iType = DialNumberType.LongDistance
                'alternativ also auch wieder einfach sNumber verwenden...
                If sNumber.IndexOf("00") = 0 Then
                    sParsedNumber = sNumber
                Else
                    iType = DialNumberType.LongDistance
                    If sNumber.IndexOf("0") = 0 Then
                        If sCountryCode.Length > 0 Then
                            If sCountryCode = Me.CurrentCountryCode Then
                                sParsedNumber = sNumber
                            Else
                                Select Case sCountryCode
                                    Case "39"
                                        sParsedNumber = "00" & sCountryCode & sNumber
                                    Case Else
                                        sParsedNumber = "00" & sCountryCode & sNumber.Substring(1)
                                End Select
                            End If
                        Else
                            'Ohne Landeskennzahl
                            sParsedNumber = sNumber
                        End If
                    Else
                        If sCountryCode.Length > 0 Then
                            If sCountryCode = Me.CurrentCountryCode Then
                                sParsedNumber = "0" & sNumber
                            Else
                                Select Case sCountryCode
                                    Case "39"
                                        sParsedNumber = "00" & sCountryCode & "0" & sNumber
                                    Case Else
                                        sParsedNumber = "00" & sCountryCode & sNumber
                                End Select
                            End If
                        Else
                            'Ohne Landeskennzahl
                            sParsedNumber = "0" & sNumber
                        End If
                    End If
                End If
        End Select

        Try
            ' A parsed number that begins with the current area code string is reclassified as
            ' local, whatever the length rule decided.
            If m_sCurrentAreaCode.Length > 0 Then
                If sParsedNumber.IndexOf(m_sCurrentAreaCode) = 0 Then
                    iType = DialNumberType.Local
                End If
            End If

            Select Case iType
                Case DialNumberType.Intern
                    Return sParsedNumber
                Case DialNumberType.Local
                    ' With the configuration's own dial settings, local and long-distance numbers
                    ' get the same DialPrefix. Otherwise they get the location's local or
                    ' long-distance access code. Internal numbers never get a prefix.
                    If g_Configuration.Tapi.UseOwnDialSettings = True Then
                        Return g_Configuration.Tapi.DialPrefix & sParsedNumber
                    Else
                        Return Me.m_sCurrentLocalAccessCode & sParsedNumber
                    End If
                Case DialNumberType.LongDistance
                    If g_Configuration.Tapi.UseOwnDialSettings = True Then
                        Return g_Configuration.Tapi.DialPrefix & sParsedNumber
                    Else
                        Return Me.m_sCurrentLongDistanceAccessCode & sParsedNumber
                    End If
            End Select

        Catch ex As Exception

        End Try

        ' Reached only when the prefix step throws. The number is then returned without any access
        ' code or dial prefix.
        Return sParsedNumber

    End Function

#Region "Interface"

    ''' <summary>
    ''' Number of lines the control reports; reading it requires the control to exist.
    ''' </summary>
    Public ReadOnly Property LineCount() As Integer
        Get
            Return m_Tapi.Lines.Count
        End Get
    End Property
    ''' <summary>
    ''' Default property, so a caller can write manager(0) to get a line's name. An index outside 0
    ''' to LineCount - 1 gives an empty string. The collection is indexed with an Object, so the
    ''' integer is boxed first.
    ''' </summary>
    Default Public ReadOnly Property LineName(ByVal Index As Integer) As String
        Get
            If Index >= 0 And Index < Me.LineCount Then
                Return m_Tapi.Lines.Item(CType(Index, Object)).Name
            End If
            Return ""
        End Get
    End Property
    Public ReadOnly Property IsActive() As Boolean
        Get
            Return m_IsActive
        End Get
    End Property


    ''' <summary>
    ''' Opens the configuration dialog of the first line whose name matches TapiDeviceName, ignoring
    ''' case. WindowHandle is passed to the dialog as its owner. A missing line or a dialog failure
    ''' is recorded as an error.
    ''' </summary>
    Public Sub ShowProperties(ByVal TapiDeviceName As String, ByVal WindowHandle As Integer)
        Dim i As Integer
        Dim oLine As TAPIEx.TAPILine

        If m_Tapi Is Nothing = True Then Exit Sub

        With m_Tapi
            If .Lines.Count = 0 Then
                Me.SetError(TapiManagerRes.CantFindAnyTapiDevice)
                Exit Sub
            End If

            ' The search keeps each inspected line in oLine, so m_oLine, the active line that the
            ' call methods use, stays as it is.
            For i = 0 To .Lines.Count - 1
                oLine = .Lines.Item(CType(i, Object))
                If oLine.Name.ToLower = TapiDeviceName.ToLower Then
                    Try
                        oLine.ConfigDlg(WindowHandle, "")
                    Catch ex As Exception
                        Me.SetError("TAPI-Device has no Properties" & vbNewLine & ex.Message)
                    End Try
                    Exit Sub
                End If
            Next

            Me.SetError(String.Format(TapiManagerRes.CantFindTapiDevice, TapiDeviceName))

        End With

    End Sub

    ''' <summary>
    ''' Builds a readable report of the named line's privilege and capabilities and shows it in a
    ''' message box. Bit-flag values are turned into enum member names through DumpFlags.
    ''' </summary>
    Public Sub ShowInfos(ByVal TapiDeviceName As String)

        Me.ClearError()

        Dim i As Integer
        Dim oLine As TAPIEx.TAPILine
        Dim oLineCaps As TAPIEx.ILineCaps

        If m_Tapi Is Nothing = True Then Exit Sub

        With m_Tapi
            If .Lines.Count = 0 Then
                Me.SetError(TapiManagerRes.CantFindAnyTapiDevice)
                Exit Sub
            End If

            ' Same line search as ShowProperties, leaving m_oLine as it is.
            For i = 0 To .Lines.Count - 1
                oLine = .Lines.Item(CType(i, Object))
                If oLine.Name.ToLower = TapiDeviceName.ToLower Then
                    Try
                        Dim oSB As New System.Text.StringBuilder
                        oSB.Append("Name: " & oLine.Name & vbNewLine)
                        ' Privilege is cast to Integer and listed as the names of the
                        ' LINECALLPRIVILEGE flags it contains.
                        oSB.Append("Privilege: " & Me.DumpFlags(CInt(oLine.Privilege), GetType(TAPIEx.LINECALLPRIVILEGE)) & vbNewLine)
                        oLineCaps = oLine.Caps
                        ' Lines without capability data show only the name and privilege.
                        If Not oLineCaps Is Nothing Then
                            ' The capability text may span several lines. Each line break is
                            ' followed by a tab, so every line stays indented under its heading.
                            oSB.Append("Address Capability: " & vbNewLine & _
                                vbTab & Replace(oLineCaps.Address_Capability_Flag_Str, vbNewLine, vbNewLine & vbTab) & vbNewLine)
                            oSB.Append("Address Features: " & oLineCaps.Address_Features_Str & vbNewLine)
                            oSB.Append("Address Type: " & oLineCaps.Address_Type_Str & vbNewLine)
                            oSB.Append("Call Features: " & oLineCaps.Call_Features_Str & vbNewLine)
                            oSB.Append("Call States: " & oLineCaps.CallStates_Str & vbNewLine)
                            oSB.Append("Line Features: " & oLineCaps.Line_Features_Str & vbNewLine)
                            oSB.Append("Bearer Modes: " & oLineCaps.Bearer_Modes_str & vbNewLine)
                            oSB.Append("Media Modes: " & oLineCaps.Media_Modes_Str & vbNewLine)
                            oSB.Append("Negotiated Version: " & oLineCaps.Negotiated_Version & vbNewLine)
                            oSB.Append("Provider Info: " & oLineCaps.Provider_Info & vbNewLine)
                            oSB.Append("Supports: " & oLineCaps.Supports & vbNewLine)
                            oSB.Append("Provider Info: " & oLineCaps.Switch_Info & vbNewLine)
                            ' The caller-ID and digit and tone mode values are bit masks, so they
                            ' are shown as space-separated enum names rather than numbers.
                            oSB.Append("CallerIDFlags: " & Me.DumpFlags(oLineCaps.CallerIDFlags, GetType(TAPIEx.LINECALLPARTYID)) & vbNewLine)
                            oSB.Append("GenerateDigitModes: " & Me.DumpFlags(oLineCaps.GenerateDigitModes, GetType(TAPIEx.TAPI_DIGITMODE)) & vbNewLine)
                            oSB.Append("MonitorDigitModes: " & Me.DumpFlags(oLineCaps.MonitorDigitModes, GetType(TAPIEx.TAPI_DIGITMODE)) & vbNewLine)
                            oSB.Append("GenerateToneModes: " & Me.DumpFlags(oLineCaps.GenerateToneModes, GetType(TAPIEx.TAPI_TONEMODE)) & vbNewLine)
                            oSB.Append("Max active calls: " & oLineCaps.Max_active_calls & vbNewLine)
                            oSB.Append("Max conferenced calls: " & oLineCaps.Max_conferenced_calls & vbNewLine)
                            oSB.Append("Max held calls: " & oLineCaps.max_held_calls & vbNewLine)
                            oSB.Append("Max Data Rate: " & oLineCaps.Max_Data_Rate & vbNewLine)
                        End If
                        MsgBox(oSB.ToString, MsgBoxStyle.Information, "Informationen zum TAPI-Gerät")
                    Catch ex As Exception
                        Me.SetError("Error while getting TAPI-Infos." & vbNewLine & ex.Message)
                    End Try
                    Exit Sub
                End If
            Next

            Me.SetError(String.Format(TapiManagerRes.CantFindTapiDevice, TapiDeviceName))

        End With

    End Sub


    ''' <summary>
    ''' Open tapi interface devicename.
    ''' </summary>
    ''' <param name="TapiDeviceName">Name of the device you want to initial</param>
    ''' <remarks>When call you first get an error becaure you havent activated the device you want to use, use
    ''' the IsActive() function for check.</remarks>
    Public Sub Activate(ByVal TapiDeviceName As String)

        ' Does nothing when the control is missing or a line is already active. To switch devices,
        ' call Deactivate first.
        Dim i As Integer

        If m_Tapi Is Nothing = True Then Exit Sub
        If m_IsActive = True Then Exit Sub

        Me.ClearError()

        With m_Tapi
            If .Lines.Count = 0 Then
                Me.SetError(TapiManagerRes.CantFindAnyTapiDevice)
                Exit Sub
            End If

            For i = 0 To .Lines.Count - 1
                ' Unlike ShowProperties and ShowInfos, the search itself writes m_oLine, so the
                ' line that matches becomes the active one.
                m_oLine = .Lines.Item(CType(i, Object))
                If m_oLine.Name.ToLower = TapiDeviceName.ToLower Then
                    ' Open reports success as a Boolean. Only then does the manager become active,
                    ' and the name is recorded as the caller spelled it.
                    If m_oLine.Open Then

                        m_IsActive = True
                        m_sDeviceName = TapiDeviceName
                        m_oLine.Privilege = 6
                    Else

                        ' The open failure is recorded with the control's own error text.
                        Me.SetError(String.Format(TapiManagerRes.CantInitializeTapiDevice, TapiDeviceName) & vbNewLine & m_Tapi.ErrString)
                        Exit Sub
                    End If
                    Exit Sub
                End If
            Next

            ' Reached only when no line name matched.
            Me.SetError(String.Format(TapiManagerRes.CantFindTapiDevice, TapiDeviceName))

        End With

    End Sub


    ''' <summary>
    ''' Closes every line through CloseAll and ignores any exception, so IsActive and the device
    ''' name are reset in all cases. m_oLine keeps referring to the old line.
    ''' </summary>
    Public Sub Deactivate()
        Try
            m_Tapi.CloseAll()
        Catch ex As Exception

        End Try
        m_IsActive = False
        m_sDeviceName = String.Empty
    End Sub


    ''' <summary>
    ''' Tests the HOLD bit of the active line's call features. It is False when no line has been
    ''' chosen or the line reports no capabilities.
    ''' </summary>
    Public ReadOnly Property CanHoldCall() As Boolean
        Get
            If m_oLine Is Nothing = True Then Return False
            If m_oLine.Caps Is Nothing = True Then Return False
            Return (m_oLine.Caps.Call_Features And TAPIEx.LINECALLFEATURE.LINECALLFEATURE_HOLD) > 0
        End Get
    End Property
    ''' <summary>
    ''' Same test as CanHoldCall, using the BLINDTRANSFER feature bit.
    ''' </summary>
    Public ReadOnly Property CanBlindTransferCall() As Boolean
        Get
            If m_oLine Is Nothing = True Then Return False
            If m_oLine.Caps Is Nothing = True Then Return False
            Return (m_oLine.Caps.Call_Features And TAPIEx.LINECALLFEATURE.LINECALLFEATURE_BLINDTRANSFER) > 0
        End Get
    End Property

    ''' <summary>
    ''' Places an outgoing call on the active line with the number exactly as given. This method
    ''' applies no prefixes; GetParsedNumberForCall is the one that adds them. A null or empty
    ''' number returns quietly, without recording an error.
    ''' </summary>
    Public Sub CallNumber(ByVal sNumber As String)
        Dim oCall As TAPIEx.ITAPICall = Nothing

        Me.ClearError()
        If Me.IsActive = False Then
            Me.SetError(TapiManagerRes.PleaseActivateTapiManager)
            Exit Sub
        End If

        If sNumber Is Nothing Then
            Exit Sub
        End If

        If sNumber = String.Empty Then
            Exit Sub
        End If

        If m_Tapi Is Nothing Then Exit Sub
        If m_oLine Is Nothing Then Exit Sub

        Try
            ' An exception from MakeCall skips the rest and goes straight to the release at Leave.
            oCall = m_oLine.MakeCall(sNumber)
        Catch ex As Exception
            Me.SetError(TapiManagerRes.CantMakeCall & vbNewLine & ex.Message)
            GoTo Leave
        End Try

        If oCall Is Nothing Then
            Me.SetError(TapiManagerRes.CantMakeCall & vbNewLine & "TAPI-CallObject is nothing.")
        Else
            ' Any non-zero ErrCode counts as failure, even when a call object came back.
            If m_Tapi.ErrCode Then
                Me.SetError(String.Format(TapiManagerRes.TAPIErrorWhileMakeCall, sNumber) & vbNewLine & _
                    "TAPI-Fehler: " & _
                    m_Tapi.ErrCode _
                    & " " & m_Tapi.ErrString)
            Else
                Try
                    ' On success the new call is accepted with an empty message, and any exception
                    ' from that is ignored.
                    oCall.Accept("")
                Catch ex As Exception

                End Try
            End If
        End If

Leave:
        ' Reached on every path after the checks. It releases the call's COM wrapper whether the
        ' call was made or not; a Nothing call is skipped.
        Me.KillComObject(oCall)

    End Sub


    ''' <summary>
    ''' Sends the digits as DTMF tones on the call whose User_Data3 holds the item's CallID.
    ''' AnswerCall, AcceptCall, HoldCall and UnHoldCall share this pattern. If the operation fails
    ''' with ErrCode &amp;H80000046, the call is switched to owner privilege and tried once more.
    ''' Any other code, or a second failure, is recorded with the TAPI code and text.
    ''' </summary>
    Public Sub DialDTMFDigits(ByVal oCallItem As CallHistoryItem, ByVal Digits As String)
        Me.ClearError()
        If Me.IsActive = False Then
            Me.SetError(TapiManagerRes.PleaseActivateTapiManager)
            Exit Sub
        End If

        ' An unknown CallID returns without recording an error of its own. GetTapiCallFromCallID
        ' records one only when reading the call list throws.
        Dim oCall As TAPIEx.TAPICall = Me.GetTapiCallFromCallID(oCallItem.CallID)
        If oCall Is Nothing Then
            Exit Sub
        End If

        Try
            If oCall.GenerateDTMF(Digits, TAPIEx.TAPI_DIGITMODE.TAPIDIGITMODE_DTMF) = False Then
                If m_Tapi.ErrCode = &H80000046 Then
                    If oCall.SetCallPrivilege(TAPIEx.LINECALLPRIVILEGE.LINECALLPRIVILEGE_OWNER) = False Then
                        Me.SetError(TapiManagerRes.CantCreateDTMFSignal & vbNewLine & _
                            String.Format(TapiManagerRes.TAPIError, m_Tapi.ErrCode.ToString, m_Tapi.ErrString))
                    Else
                        If oCall.GenerateDTMF(Digits, TAPIEx.TAPI_DIGITMODE.TAPIDIGITMODE_DTMF) = False Then
                            Me.SetError(TapiManagerRes.CantCreateDTMFSignal & vbNewLine & _
                                String.Format(TapiManagerRes.TAPIError, m_Tapi.ErrCode.ToString, m_Tapi.ErrString))
                        End If
                    End If
                Else
                    Me.SetError(TapiManagerRes.CantCreateDTMFSignal & vbNewLine & _
                        String.Format(TapiManagerRes.TAPIError, m_Tapi.ErrCode.ToString, m_Tapi.ErrString))
                End If
            End If
        Catch ex As Exception
            ' For exceptions, the TAPI code and text are added only when the control holds a
            ' non-zero ErrCode.
            If m_Tapi.ErrCode Then
                Me.SetError(TapiManagerRes.CantCreateDTMFSignal & vbNewLine & _
                    String.Format(TapiManagerRes.TAPIError, m_Tapi.ErrCode.ToString, m_Tapi.ErrString) & vbNewLine & _
                    ex.Message)
            Else
                Me.SetError(TapiManagerRes.CantCreateDTMFSignal & vbNewLine & _
                    ex.Message)
            End If
        End Try

        ' Releases the call's COM wrapper on every path after the lookup.
        Me.KillComObject(oCall)

    End Sub


    ''' <summary>
    ''' Hangs up the call with the given CallID. There is no privilege retry here; only an exception
    ''' from Drop is recorded as an error.
    ''' </summary>
    Public Sub DropCall(ByVal oCallItem As CallHistoryItem)

        Me.ClearError()
        If Me.IsActive = False Then
            Me.SetError(TapiManagerRes.PleaseActivateTapiManager)
            Exit Sub
        End If

        Dim oCall As TAPIEx.TAPICall = Me.GetTapiCallFromCallID(oCallItem.CallID)
        If oCall Is Nothing Then
            Exit Sub
        End If

        Try
            oCall.Drop()
        Catch ex As Exception
            If m_Tapi.ErrCode Then
                Me.SetError(TapiManagerRes.CantDropCall & vbNewLine & _
                    String.Format(TapiManagerRes.TAPIError, m_Tapi.ErrCode.ToString, m_Tapi.ErrString) & vbNewLine & _
                    ex.Message)
            Else
                Me.SetError(TapiManagerRes.CantDropCall & vbNewLine & _
                     ex.Message)
            End If
        End Try

        Me.KillComObject(oCall)

    End Sub
    ''' <summary>
    ''' Answers the call, retrying once with owner privilege when the first attempt fails with
    ''' &amp;H80000046, as in DialDTMFDigits.
    ''' </summary>
    Public Sub AnswerCall(ByVal oCallItem As CallHistoryItem)

        Me.ClearError()
        If Me.IsActive = False Then
            Me.SetError(TapiManagerRes.PleaseActivateTapiManager)
            Exit Sub
        End If

        Dim oCall As TAPIEx.TAPICall = Me.GetTapiCallFromCallID(oCallItem.CallID)
        If oCall Is Nothing Then
            Exit Sub
        End If

        Try
            If oCall.Answer() = False Then
                If m_Tapi.ErrCode = &H80000046 Then
                    If oCall.SetCallPrivilege(TAPIEx.LINECALLPRIVILEGE.LINECALLPRIVILEGE_OWNER) = False Then
                        Me.SetError(TapiManagerRes.CantAnswerCall & vbNewLine & _
                            String.Format(TapiManagerRes.TAPIError, m_Tapi.ErrCode.ToString, m_Tapi.ErrString))
                    Else
                        If oCall.Answer() = False Then
                            Me.SetError(TapiManagerRes.CantAnswerCall & vbNewLine & _
                                String.Format(TapiManagerRes.TAPIError, m_Tapi.ErrCode.ToString, m_Tapi.ErrString))
                        End If
                    End If
                Else
                    Me.SetError(TapiManagerRes.CantAnswerCall & vbNewLine & _
                        String.Format(TapiManagerRes.TAPIError, m_Tapi.ErrCode.ToString, m_Tapi.ErrString))
                End If
            End If
        Catch ex As Exception
            If m_Tapi.ErrCode Then
                Me.SetError(TapiManagerRes.CantAnswerCall & vbNewLine & _
                    String.Format(TapiManagerRes.TAPIError, m_Tapi.ErrCode.ToString, m_Tapi.ErrString) & vbNewLine & _
                    ex.Message)
            Else
                Me.SetError(TapiManagerRes.CantAnswerCall & vbNewLine & _
                     ex.Message)
            End If
        End Try

        Me.KillComObject(oCall)

    End Sub

    ''' <summary>
    ''' Accepts the call, passing Message through to Accept; the failure and retry handling matches
    ''' DialDTMFDigits.
    ''' </summary>
    Public Sub AcceptCall(ByVal oCallItem As CallHistoryItem, ByVal Message As String)

        Me.ClearError()
        If Me.IsActive = False Then
            Me.SetError(TapiManagerRes.PleaseActivateTapiManager)
            Exit Sub
        End If

        Dim oCall As TAPIEx.TAPICall = Me.GetTapiCallFromCallID(oCallItem.CallID)
        If oCall Is Nothing Then
            Exit Sub
        End If

        Try
            If oCall.Accept(Message) = False Then
                If m_Tapi.ErrCode = &H80000046 Then
                    If oCall.SetCallPrivilege(TAPIEx.LINECALLPRIVILEGE.LINECALLPRIVILEGE_OWNER) = False Then
                        Me.SetError(TapiManagerRes.CantAcceptCall & vbNewLine & _
                            String.Format(TapiManagerRes.TAPIError, m_Tapi.ErrCode.ToString, m_Tapi.ErrString))
                    Else
                        If oCall.Accept(Message) = False Then
                            Me.SetError(TapiManagerRes.CantAcceptCall & vbNewLine & _
                                String.Format(TapiManagerRes.TAPIError, m_Tapi.ErrCode.ToString, m_Tapi.ErrString))
                        End If
                    End If
                Else
                    Me.SetError(TapiManagerRes.CantAcceptCall & vbNewLine & _
                        String.Format(TapiManagerRes.TAPIError, m_Tapi.ErrCode.ToString, m_Tapi.ErrString))
                End If
            End If
        Catch ex As Exception
            If m_Tapi.ErrCode Then
                Me.SetError(TapiManagerRes.CantAcceptCall & vbNewLine & _
                    String.Format(TapiManagerRes.TAPIError, m_Tapi.ErrCode.ToString, m_Tapi.ErrString) & vbNewLine & _
                    ex.Message)
            Else
                Me.SetError(TapiManagerRes.CantAcceptCall & vbNewLine & _
                     ex.Message)
            End If
        End Try

        Me.KillComObject(oCall)

    End Sub

    ''' <summary>
    ''' Puts the call on hold, with the same owner-privilege retry on &amp;H80000046.
    ''' </summary>
    Public Sub HoldCall(ByVal oCallItem As CallHistoryItem)

        Me.ClearError()

        If Me.IsActive = False Then
            Me.SetError(TapiManagerRes.PleaseActivateTapiManager)
            Exit Sub
        End If

        Dim oCall As TAPIEx.TAPICall = Me.GetTapiCallFromCallID(oCallItem.CallID)
        If oCall Is Nothing Then
            Exit Sub
        End If
        Try
            If oCall.Hold() = False Then
                If m_Tapi.ErrCode = &H80000046 Then
                    If oCall.SetCallPrivilege(TAPIEx.LINECALLPRIVILEGE.LINECALLPRIVILEGE_OWNER) = False Then
                        Me.SetError(TapiManagerRes.CantHoldCall & vbNewLine & _
                            String.Format(TapiManagerRes.TAPIError, m_Tapi.ErrCode.ToString, m_Tapi.ErrString))
                    Else
                        If oCall.Hold() = False Then
                            Me.SetError(TapiManagerRes.CantHoldCall & vbNewLine & _
                                String.Format(TapiManagerRes.TAPIError, m_Tapi.ErrCode.ToString, m_Tapi.ErrString))
                        End If
                    End If
                Else
                    Me.SetError(TapiManagerRes.CantHoldCall & vbNewLine & _
                        String.Format(TapiManagerRes.TAPIError, m_Tapi.ErrCode.ToString, m_Tapi.ErrString))
                End If
            End If
        Catch ex As Exception
            If m_Tapi.ErrCode Then
                Me.SetError(TapiManagerRes.CantHoldCall & vbNewLine & _
                    String.Format(TapiManagerRes.TAPIError, m_Tapi.ErrCode.ToString, m_Tapi.ErrString) & vbNewLine & _
                    ex.Message)
            Else
                Me.SetError(TapiManagerRes.CantHoldCall & vbNewLine & _
                     ex.Message)
            End If
        End Try

        Me.KillComObject(oCall)

    End Sub

    ''' <summary>
    ''' Takes the call off hold, with the same owner-privilege retry on &amp;H80000046.
    ''' </summary>
    Public Sub UnHoldCall(ByVal oCallItem As CallHistoryItem)

        Me.ClearError()

        If Me.IsActive = False Then
            Me.SetError(TapiManagerRes.PleaseActivateTapiManager)
            Exit Sub
        End If

        Dim oCall As TAPIEx.TAPICall = Me.GetTapiCallFromCallID(oCallItem.CallID)
        If oCall Is Nothing Then
            Exit Sub
        End If

        Try
            If oCall.UnHold() = False Then
                If m_Tapi.ErrCode = &H80000046 Then
                    If oCall.SetCallPrivilege(TAPIEx.LINECALLPRIVILEGE.LINECALLPRIVILEGE_OWNER) = False Then
                        Me.SetError(TapiManagerRes.CantUnHoldCall & vbNewLine & _
                            String.Format(TapiManagerRes.TAPIError, m_Tapi.ErrCode.ToString, m_Tapi.ErrString))
                    Else
                        If oCall.UnHold() = False Then
                            Me.SetError(TapiManagerRes.CantUnHoldCall & vbNewLine & _
                                String.Format(TapiManagerRes.TAPIError, m_Tapi.ErrCode.ToString, m_Tapi.ErrString))
                        End If
                    End If
                Else
                    Me.SetError(TapiManagerRes.CantUnHoldCall & vbNewLine & _
                        String.Format(TapiManagerRes.TAPIError, m_Tapi.ErrCode.ToString, m_Tapi.ErrString))
                End If
            End If
        Catch ex As Exception
            If m_Tapi.ErrCode Then
                Me.SetError(TapiManagerRes.CantUnHoldCall & vbNewLine & _
                    String.Format(TapiManagerRes.TAPIError, m_Tapi.ErrCode.ToString, m_Tapi.ErrString) & vbNewLine & _
                    ex.Message)
            Else
                Me.SetError(TapiManagerRes.CantUnHoldCall & vbNewLine & _
                    ex.Message)
            End If
        End Try

        Me.KillComObject(oCall)

    End Sub

    ''' <summary>
    ''' Starts a consultation transfer of the given call. Unlike the methods above, the
    ''' owner-privilege retry follows every SetupTransfer failure. The first failure is recorded at
    ''' once only when its code is not &amp;H80000046.
    ''' </summary>
    Public Sub TransferCall(ByVal oCallItem As CallHistoryItem)

        Me.ClearError()

        If Me.IsActive = False Then
            Me.SetError(TapiManagerRes.PleaseActivateTapiManager)
            Exit Sub
        End If

        Dim oCall As TAPIEx.TAPICall = Me.GetTapiCallFromCallID(oCallItem.CallID)
        If oCall Is Nothing Then
            Exit Sub
        End If

        Try
            If oCall.SetupTransfer() = False Then
                If m_Tapi.ErrCode <> &H80000046 Then
                    Me.SetError(TapiManagerRes.CantTransferCall & vbNewLine & _
                            String.Format(TapiManagerRes.TAPIError, m_Tapi.ErrCode.ToString, m_Tapi.ErrString))
                End If
                If oCall.SetCallPrivilege(TAPIEx.LINECALLPRIVILEGE.LINECALLPRIVILEGE_OWNER) = False Then
                    Me.SetError(TapiManagerRes.CantTransferCall & vbNewLine & _
                            String.Format(TapiManagerRes.TAPIError, m_Tapi.ErrCode.ToString, m_Tapi.ErrString))
                Else
                    If oCall.SetupTransfer() = False Then
                        Me.SetError(TapiManagerRes.CantTransferCall & vbNewLine & _
                            String.Format(TapiManagerRes.TAPIError, m_Tapi.ErrCode.ToString, m_Tapi.ErrString))
                    End If
                End If
            End If
        Catch ex As Exception
            If m_Tapi.ErrCode Then
                Me.SetError(TapiManagerRes.CantTransferCall & vbNewLine & _
                    String.Format(TapiManagerRes.TAPIError, m_Tapi.ErrCode.ToString, m_Tapi.ErrString) & vbNewLine & _
                    ex.Message)
            Else
                Me.SetError(TapiManagerRes.CantTransferCall & vbNewLine & _
                    ex.Message)
            End If
        End Try

        Me.KillComObject(oCall)

    End Sub
    ''' <summary>
    ''' Transfers the call to DestinationAddress without consultation. It follows the
    ''' retry-after-any-failure pattern of TransferCall. A blank or whitespace-only destination
    ''' returns after the call lookup, without recording an error.
    ''' </summary>
    Public Sub BlindTransferCall(ByVal oCallItem As CallHistoryItem, ByVal DestinationAddress As String)

        Me.ClearError()
        If Me.IsActive = False Then
            Me.SetError(TapiManagerRes.PleaseActivateTapiManager)
            Exit Sub
        End If

        Dim oCall As TAPIEx.TAPICall = Me.GetTapiCallFromCallID(oCallItem.CallID)
        If oCall Is Nothing Then
            Exit Sub
        End If
        If DestinationAddress.Trim = String.Empty Then
            Exit Sub
        End If

        Try
            If oCall.BlindTransfer(DestinationAddress) = False Then
                If m_Tapi.ErrCode <> &H80000046 Then
                    Me.SetError(TapiManagerRes.CantBlindTransferCall & vbNewLine & _
                        String.Format(TapiManagerRes.TAPIError, m_Tapi.ErrCode.ToString, m_Tapi.ErrString))
                End If
                If oCall.SetCallPrivilege(TAPIEx.LINECALLPRIVILEGE.LINECALLPRIVILEGE_OWNER) = False Then
                    Me.SetError(TapiManagerRes.CantBlindTransferCall & vbNewLine & _
                        String.Format(TapiManagerRes.TAPIError, m_Tapi.ErrCode.ToString, m_Tapi.ErrString))
                Else
                    If oCall.BlindTransfer(DestinationAddress) = False Then
                        Me.SetError(TapiManagerRes.CantBlindTransferCall & vbNewLine & _
                            String.Format(TapiManagerRes.TAPIError, m_Tapi.ErrCode.ToString, m_Tapi.ErrString))
                    End If
                End If
            End If
        Catch ex As Exception
            If m_Tapi.ErrCode Then
                Me.SetError(TapiManagerRes.CantBlindTransferCall & vbNewLine & _
                    String.Format(TapiManagerRes.TAPIError, m_Tapi.ErrCode.ToString, m_Tapi.ErrString) & vbNewLine & _
                    ex.Message)
            Else
                Me.SetError(TapiManagerRes.CantBlindTransferCall & vbNewLine & _
                    ex.Message)
            End If
        End Try

        Me.KillComObject(oCall)

    End Sub

    ''' <summary>
    ''' Records the call's audio to a fixed file path. The wrapper is then released directly, and an
    ''' exception from the release is ignored rather than recorded, unlike KillComObject.
    ''' </summary>
    Public Sub RecordCall(ByVal oCallItem As CallHistoryItem)

        Me.ClearError()
        If Me.IsActive = False Then
            Me.SetError(TapiManagerRes.PleaseActivateTapiManager)
            Exit Sub
        End If

        Dim oCall As TAPIEx.TAPICall = Me.GetTapiCallFromCallID(oCallItem.CallID)
        If oCall Is Nothing Then
            Exit Sub
        End If

        If oCall.Record("c:\test.wav") = False Then
            Me.SetError("Fehler beim Aufzeichnen eines Gespräches." & vbNewLine & _
                "TAPI-Fehler: " & _
                m_Tapi.ErrCode _
                & " " & m_Tapi.ErrString)
        End If

        Try
            If Not oCall Is Nothing Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(oCall)
                oCall = Nothing
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Sets the control's wave device classes, which apply beyond this one call. It then starts
    ''' playback that redirects wave input and recording into the wave-in buffer. Each failure is
    ''' recorded with the same message text.
    ''' </summary>
    Public Sub PlayCall(ByVal oCallItem As CallHistoryItem)

        Me.ClearError()
        If Me.IsActive = False Then
            Me.SetError(TapiManagerRes.PleaseActivateTapiManager)
            Exit Sub
        End If

        Dim oCall As TAPIEx.TAPICall = Me.GetTapiCallFromCallID(oCallItem.CallID)
        If oCall Is Nothing Then
            Exit Sub
        End If

        m_Tapi.WavePlayDeviceClass = "WAVE_MAPPER"
        m_Tapi.WaveRecordDeviceClass = "wave/in"
        'The following line also plays the incoming sound to the waveout.
        'if you dont want this, then don't set the redirectto:waveout flag.
        Try
            If oCall.PlaybackFile("REDIRECT:FROMWAVEIN") = False Then
                Me.SetError("Fehler beim Wiedergeben eines Gespräches." & vbNewLine & _
                "TAPI-Fehler: " & _
                m_Tapi.ErrCode _
                & " " & m_Tapi.ErrString)
            End If

            If oCall.Record("ACCESS:WAVEINBUFFER") = False Then
                Me.SetError("Fehler beim Wiedergeben eines Gespräches." & vbNewLine & _
                "TAPI-Fehler: " & _
                m_Tapi.ErrCode _
                & " " & m_Tapi.ErrString)
            End If
        Catch ex As Exception
            Me.SetError("Fehler beim Wiedergeben eines Gespräches." & vbNewLine & ex.Message)
        End Try
        Try
            If Not oCall Is Nothing Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(oCall)
                oCall = Nothing
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Linear search of the active line's calls for the one whose User_Data3 matches the Guid,
    ''' compared as strings ignoring case. Calls on other lines are never found. It returns Nothing
    ''' when there is no control, no active line or no match, or when reading an item throws; only
    ''' that last case records an error.
    ''' </summary>
    Private Function GetTapiCallFromCallID(ByVal oCallID As Guid) As TAPIEx.TAPICall
        Dim oCall As TAPIEx.TAPICall

        If Me.m_Tapi Is Nothing Then Return Nothing
        If Me.m_oLine Is Nothing Then Return Nothing

        Dim i As Integer

        For i = 0 To Me.m_oLine.Calls.Count - 1
            Try
                oCall = Me.m_oLine.Calls.Item(CType(i, Object))
            Catch ex2 As Exception
                Me.SetError("Error while getting Calls.Item(i)." & vbNewLine & ex2.Message)
                Return Nothing
            End Try
            ' Calls that have no Guid in User_Data3 yet are skipped; OnNewCall is where the Guid
            ' is assigned.
            If Not oCall.User_Data3 Is Nothing AndAlso String.Compare(oCall.User_Data3.ToString, oCallID.ToString, True) = 0 Then
                Return oCall
            End If
        Next

        Return Nothing

    End Function

#End Region
    ''' <summary>
    ''' Drives the splash screen's progress bar and status text, and does nothing when no splash
    ''' screen exists. Maximum is set before Value, so the value is checked against the new range.
    ''' Calling it with only a message resets the bar to 0 of 100.
    ''' </summary>
    Private Sub PrintStatus(ByVal Message As String, Optional ByVal CurrentValue As Integer = 0, Optional ByVal MaxValue As Integer = 100)
        If g_frmSplashScreen Is Nothing = False Then
            g_frmSplashScreen.ProgressBar.Maximum = MaxValue
            g_frmSplashScreen.ProgressBar.Value = CurrentValue
            g_frmSplashScreen.PrintStatus(Message)
        End If
    End Sub
#Region "Utils"
    ''' <summary>
    ''' Lists the names of the enum members whose value shares at least one bit with lValue,
    ''' separated by spaces. With members A = 1, B = 2 and C = 4, the value 5 gives "A C". A member
    ''' with value 0 never appears, and a combined member such as AB = 3 also matches the value 1.
    ''' </summary>
    Private Function DumpFlags(ByVal lValue As Long, ByVal oEnum As Type) As String
        Dim oValueArray As Array
        Dim sNameArray() As String
        Dim lEnumValue As Long
        Dim i As Integer

        Dim sReturn As String = String.Empty

        oValueArray = [Enum].GetValues(oEnum)
        sNameArray = [Enum].GetNames(oEnum)

        For i = 0 To oValueArray.Length - 1
            lEnumValue = CType(oValueArray.GetValue(i), Long)
            If (lValue And lEnumValue) Then
                If sReturn <> String.Empty Then
                    sReturn &= " "
                End If
                sReturn &= sNameArray(i)
            End If
        Next

        Return sReturn

    End Function

    ''' <summary>
    ''' Releases one reference of a COM wrapper and records any exception as an error. Clearing
    ''' oObject clears only this ByVal copy, so the caller's variable still refers to the released
    ''' wrapper.
    ''' </summary>
    Private Sub KillComObject(ByVal oObject As Object)
        Try
            If Not oObject Is Nothing Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(oObject)
                oObject = Nothing
            End If
        Catch ex As Exception
            Me.SetError(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Calls ReleaseComObject until the reference count reaches zero, releasing the wrapper
    ''' completely. There is no Catch, so an exception passes to the caller after the Finally.
    ''' </summary>
    Private Sub ReleaseComObject(ByVal o As Object)
        Try
            If o Is Nothing = False Then
                Do While System.Runtime.InteropServices.Marshal.ReleaseComObject(o) > 0

                Loop
            End If
        Finally
            o = Nothing
        End Try
    End Sub
#End Region
#Region "TAPI Events"

    Private Sub m_Tapi_OnCallerID(ByVal m_Call As TAPIEx.TAPICall, ByVal CallerName As String, ByVal CallerNumber As String) Handles m_Tapi.OnCallerID

    End Sub
    ''' <summary>
    ''' Raises Connected when the connected-party info changed. It also raises NewOutgoing when the
    ''' called-party info changed on an outbound call, so one notification can produce both events.
    ''' Calls without a Guid are ignored.
    ''' </summary>
    Private Sub m_Tapi_OnCallInfoChanged(ByVal m_Call As TAPIEx.TAPICall, ByVal CallInfoState As TAPIEx.LINECALLINFOSTATE) Handles m_Tapi.OnCallInfoChanged
        If m_bEventIsRunning = True Then Exit Sub

        If m_Call.User_Data3 Is Nothing Then Exit Sub

        Dim oID As Guid = CType(m_Call.User_Data3, Guid)

        Dim oDirection As CallHistoryItemDirection
        ' Any origin other than outbound is treated as incoming.
        If m_Call.CallOrigin = TAPIEx.LINECALLORIGIN.LINECALLORIGIN_OUTBOUND Then
            oDirection = CallHistoryItemDirection.Outgoing
        Else
            oDirection = CallHistoryItemDirection.Incoming
        End If

        Dim bCalledIDChanged As Boolean
        Dim bConnectedIDChanged As Boolean
        Dim bRedirectingIDChanged As Boolean

        ' Each flag is isolated with a bitwise And. For a CallInfoState containing CONNECTEDID and
        ' CALLEDID, both tests are True.
        bConnectedIDChanged = (TAPIEx.LINECALLINFOSTATE.LINECALLINFOSTATE_CONNECTEDID And CallInfoState) = TAPIEx.LINECALLINFOSTATE.LINECALLINFOSTATE_CONNECTEDID
        bRedirectingIDChanged = (TAPIEx.LINECALLINFOSTATE.LINECALLINFOSTATE_REDIRECTINGID And CallInfoState) = TAPIEx.LINECALLINFOSTATE.LINECALLINFOSTATE_REDIRECTINGID
        bCalledIDChanged = (TAPIEx.LINECALLINFOSTATE.LINECALLINFOSTATE_CALLEDID And CallInfoState) = TAPIEx.LINECALLINFOSTATE.LINECALLINFOSTATE_CALLEDID

        Dim oState As CallHistoryItemStates

        If bConnectedIDChanged = True Then
            oState = CallHistoryItemStates.Connected
            ' For this event the number is always the connected party's and the address always the
            ' caller's, in either direction.
            RaiseEvent CallEvent(oID, m_Call.ConnectedIDNumber, Now, m_Call.CallerIDNumber, oDirection, oState)
        End If

        If bCalledIDChanged And oDirection = CallHistoryItemDirection.Outgoing Then
            oState = CallHistoryItemStates.NewOutgoing
            RaiseEvent CallEvent(oID, m_Call.CalledIDNumber, Now, m_Call.CallerIDNumber, oDirection, oState)
        End If

        m_bEventIsRunning = False
    End Sub
    ''' <summary>
    ''' Maps call states to history events. Dial tone and ringback are reported as NewOutgoing
    ''' whatever the call's origin. Idle becomes Disconnected only when the configuration asks for
    ''' it. Every other state is ignored.
    ''' </summary>
    Private Sub m_Tapi_OnCallStateChange(ByVal m_Call As TAPIEx.TAPICall, ByVal NewState As TAPIEx.TAPI_CALLSTATE) Handles m_Tapi.OnCallStateChange
        If m_bEventIsRunning = True Then Exit Sub

        Select Case NewState

            Case TAPIEx.TAPI_CALLSTATE.TAPI_CALLSTATE_DIALTONE, TAPIEx.TAPI_CALLSTATE.TAPI_CALLSTATE_RINGBACK

                With m_Call
                    RaiseEvent CallEvent(CType(.User_Data3, Guid), .CalledIDNumber, Now, .CallerIDNumber, CallHistoryItemDirection.Outgoing, CallHistoryItemStates.NewOutgoing)
                End With

            Case TAPIEx.TAPI_CALLSTATE.TAPI_CALLSTATE_IDLE
                'Event back to idle should first rise when there has been action before. After dialing,
                'and when idle is going to be raised, then tapi has to pass through the dialing state.
                If g_Configuration.Tapi.UseIdleStateAsDisconnectEvent = True Then
                    'SenX One Workaround
                    With m_Call
                        ' Picks the numbers the same way as OnDisConnected. Outbound reports the
                        ' called number; inbound prefers the connected number and falls back to
                        ' the caller's number.
                        Select Case .CallOrigin
                            Case TAPIEx.LINECALLORIGIN.LINECALLORIGIN_OUTBOUND
                                RaiseEvent CallEvent(CType(.User_Data3, Guid), .CalledIDNumber, Now, .CallerIDNumber, CallHistoryItemDirection.Outgoing, CallHistoryItemStates.Disconnected)
                            Case Else
                                If .ConnectedIDNumber.Length > 0 Then
                                    RaiseEvent CallEvent(CType(.User_Data3, Guid), .ConnectedIDNumber, Now, .CalledIDNumber, CallHistoryItemDirection.Incoming, CallHistoryItemStates.Disconnected)
                                Else
                                    RaiseEvent CallEvent(CType(.User_Data3, Guid), .CallerIDNumber, Now, .CalledIDNumber, CallHistoryItemDirection.Incoming, CallHistoryItemStates.Disconnected)
                                End If

                        End Select

                    End With
                End If
        End Select
        m_bEventIsRunning = False
    End Sub
    ''' <summary>
    ''' Reports Connected. For outbound calls the number is the called party and the address the
    ''' caller; for inbound calls the two are swapped.
    ''' </summary>
    Private Sub m_Tapi_OnConnected(ByVal m_Call As TAPIEx.TAPICall, ByVal ConnectedMode As TAPIEx.LINECONNECTEDMODE) Handles m_Tapi.OnConnected
        If m_bEventIsRunning = True Then Exit Sub

        With m_Call
            Select Case .CallOrigin
                Case TAPIEx.LINECALLORIGIN.LINECALLORIGIN_OUTBOUND
                    RaiseEvent CallEvent(CType(.User_Data3, Guid), .CalledIDNumber, Now, .CallerIDNumber, CallHistoryItemDirection.Outgoing, CallHistoryItemStates.Connected)
                Case Else
                    RaiseEvent CallEvent(CType(.User_Data3, Guid), .CallerIDNumber, Now, .CalledIDNumber, CallHistoryItemDirection.Incoming, CallHistoryItemStates.Connected)
            End Select
        End With

        m_bEventIsRunning = False

    End Sub
    ''' <summary>
    ''' Only calls that already carry a Guid are reported, as NewOutgoing with the connected number.
    ''' </summary>
    Private Sub m_Tapi_OnDialTone(ByVal m_Call As TAPIEx.TAPICall, ByVal DialtoneMode As TAPIEx.LINEDIALTONEMODE) Handles m_Tapi.OnDialTone
        If m_bEventIsRunning = True Then Exit Sub

        With m_Call
            'programmical dialing
            If Not .User_Data3 Is Nothing Then
                RaiseEvent CallEvent(CType(.User_Data3, Guid), .ConnectedIDNumber, Now, .CallerIDNumber, CallHistoryItemDirection.Outgoing, CallHistoryItemStates.NewOutgoing)
            End If
        End With

    End Sub

    ''' <summary>
    ''' Listeners must expect Disconnected more than once for the same call. This handler, OnIdle
    ''' and, when configured, the idle state change can all report it.
    ''' </summary>
    Private Sub m_Tapi_OnDisConnected(ByVal m_Call As TAPIEx.TAPICall, ByVal DisconnectedMode As TAPIEx.LINEDISCONNECTMODE) Handles m_Tapi.OnDisConnected
        If m_bEventIsRunning = True Then Exit Sub

        With m_Call
            Select Case .CallOrigin
                Case TAPIEx.LINECALLORIGIN.LINECALLORIGIN_OUTBOUND
                    RaiseEvent CallEvent(CType(.User_Data3, Guid), .CalledIDNumber, Now, .CallerIDNumber, CallHistoryItemDirection.Outgoing, CallHistoryItemStates.Disconnected)
                Case Else
                    ' For incoming calls the connected number is preferred. When it is empty, the
                    ' caller's number is used, and the address is always the called number.
                    If .ConnectedIDNumber.Length > 0 Then
                        RaiseEvent CallEvent(CType(.User_Data3, Guid), .ConnectedIDNumber, Now, .CalledIDNumber, CallHistoryItemDirection.Incoming, CallHistoryItemStates.Disconnected)
                    Else
                        RaiseEvent CallEvent(CType(.User_Data3, Guid), .CallerIDNumber, Now, .CalledIDNumber, CallHistoryItemDirection.Incoming, CallHistoryItemStates.Disconnected)
                    End If

            End Select
        End With

        m_bEventIsRunning = False

    End Sub
    ''' <summary>
    ''' Reports OnHold only for calls that have a connected number and a Guid; the number is always
    ''' the connected one.
    ''' </summary>
    Private Sub m_Tapi_OnHold(ByVal m_Call As TAPIEx.TAPICall) Handles m_Tapi.OnHold
        If m_bEventIsRunning = True Then Exit Sub

        With m_Call
            If .ConnectedIDNumber.Length > 0 And Not .User_Data3 Is Nothing Then
                'Ein OnHold befindet sich in einem Handling..
                Select Case .CallOrigin
                    Case TAPIEx.LINECALLORIGIN.LINECALLORIGIN_OUTBOUND
                        RaiseEvent CallEvent(CType(.User_Data3, Guid), .ConnectedIDNumber, Now, .CallerIDNumber, CallHistoryItemDirection.Outgoing, CallHistoryItemStates.OnHold)
                    Case Else

                        RaiseEvent CallEvent(CType(.User_Data3, Guid), .ConnectedIDNumber, Now, .CalledIDNumber, CallHistoryItemDirection.Incoming, CallHistoryItemStates.OnHold)
                End Select
            End If
        End With

    End Sub

    ''' <summary>
    ''' Reports Disconnected when a call goes idle, under the same filter as OnHold: a connected
    ''' number and a Guid are both required.
    ''' </summary>
    Private Sub m_Tapi_OnIdle(ByVal m_Call As TAPIEx.TAPICall) Handles m_Tapi.OnIdle
        If m_bEventIsRunning = True Then Exit Sub

        With m_Call
            If .ConnectedIDNumber.Length > 0 And Not .User_Data3 Is Nothing Then
                Select Case .CallOrigin
                    Case TAPIEx.LINECALLORIGIN.LINECALLORIGIN_OUTBOUND
                        RaiseEvent CallEvent(CType(.User_Data3, Guid), .ConnectedIDNumber, Now, .CallerIDNumber, CallHistoryItemDirection.Outgoing, CallHistoryItemStates.Disconnected)
                    Case Else

                        RaiseEvent CallEvent(CType(.User_Data3, Guid), .ConnectedIDNumber, Now, .CalledIDNumber, CallHistoryItemDirection.Incoming, CallHistoryItemStates.Disconnected)
                End Select
            End If
        End With
    End Sub
    ''' <summary>
    ''' The first handler to see a call. It gives the call the Guid that every later event and
    ''' GetTapiCallFromCallID use to identify it. A call still at dial tone raises nothing here; the
    ''' dial-tone handlers report it as NewOutgoing instead.
    ''' </summary>
    Private Sub m_Tapi_OnNewCall(ByVal m_Call As TAPIEx.TAPICall) Handles m_Tapi.OnNewCall
        If m_bEventIsRunning = True Then Exit Sub
        m_bEventIsRunning = True

        ' A Guid already present is kept, so repeated notifications for the same call keep the
        ' same ID.
        If m_Call.User_Data3 Is Nothing Then
            m_Call.User_Data3 = Guid.NewGuid
        End If

        With m_Call
            If .CallState <> TAPIEx.TAPI_CALLSTATE.TAPI_CALLSTATE_DIALTONE Then
                Select Case .CallOrigin
                    Case TAPIEx.LINECALLORIGIN.LINECALLORIGIN_OUTBOUND
                        RaiseEvent CallEvent(CType(.User_Data3, Guid), .CalledIDNumber, Now, .CallerIDNumber, CallHistoryItemDirection.Outgoing, CallHistoryItemStates.NewOutgoing)
                    Case Else
                        RaiseEvent CallEvent(CType(.User_Data3, Guid), .CallerIDNumber, Now, .CalledIDNumber, CallHistoryItemDirection.Incoming, CallHistoryItemStates.NewIncoming)
                End Select
            End If
        End With

        m_bEventIsRunning = False
    End Sub

    Private Sub m_Tapi_OnRequestMakeCall(ByVal DestAddress As String, ByVal AppName As String, ByVal CalledParty As String, ByVal Comment As String) Handles m_Tapi.OnRequestMakeCall

    End Sub
    ''' <summary>
    ''' CallID identifies the call across all events. In most raises CallNumber is the remote party
    ''' and CallAddress the local one, and listeners may receive the same state more than once for a
    ''' call.
    ''' </summary>
    Public Event CallEvent(ByVal CallID As System.Guid, ByVal CallNumber As String, ByVal CallDate As Date, ByVal CallAddress As String, _
        ByVal CallDirection As CallHistoryItemDirection, ByVal CallState As CallHistoryItemStates)
    Public Event CallStateChange(ByVal Message As String)
#End Region

#Region "other Stuff"
    ''' <summary>
    ''' True only when the current Windows identity is in the built-in Administrators role. Any
    ''' exception during the check gives False.
    ''' </summary>
    Private Function IsUserAdmin() As Boolean
        Try
            Dim oWindowsIdentity As New System.Security.Principal.WindowsPrincipal(System.Security.Principal.WindowsIdentity.GetCurrent)
            If Not oWindowsIdentity.IsInRole(Security.Principal.WindowsBuiltInRole.Administrator) Then
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function
#End Region

    ''' <summary>
    ''' Categories chosen by GetParsedNumberForCall. Intern numbers are dialled without a prefix,
    ''' while Local and LongDistance get their matching access code or the configured dial prefix.
    ''' </summary>
    Private Enum DialNumberType
        Intern
        Local
        LongDistance
    End Enum

End Class
