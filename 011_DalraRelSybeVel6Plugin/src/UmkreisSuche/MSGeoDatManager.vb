' Looks up geographic data in a database that is either an Access file under the common program
' files folder or an SQL database on the current ACT host. Each public query method follows the
' same path: TryConnect picks and opens a connection, TryGetDataReader runs one text query through
' it, the rows are read, and Disconnect closes it at the CleanUp label. Errors are reported
' through the inherited ClearError/SetError state, not by exceptions. The country list is loaded
' once by TryInitCountryList and then searched in memory by the lookup functions, with no further
' database access.
Imports ACTLog = DalraRel.ACTRemote
Imports DalraRel.SybeVel6.Plugin.ErrorHandling
Imports Act.UI
Imports System.Data.OleDb
Imports Microsoft
Imports Microsoft.Win32
Imports System.IO
Imports System.Globalization
Imports System.Data.SqlClient
Imports DalraRel.SybeVel6.Plugin.Global.Utilities.MSGlobal
Imports Act.Framework
Imports DalraRel.SybeVel6.Plugin.Patch.ACTDB

Namespace UmkreisSuche

Public Class MSGeoDatManager
    Inherits BaseErrorMessage

#Region " Declarrations "

    ''' <summary>
    ''' Chosen by TryConnect and read by GetCommand to pick the matching command class; stays
    ''' Undefined until a connection succeeds.
    ''' </summary>
    Private Enum DatabaseType
        Undefined
        MSAccess
        MSSQL
    End Enum

    ''' <summary>
    ''' Shared by every query method: replaced on each successful TryConnect and closed again by
    ''' Disconnect at the end of each call.
    ''' </summary>
    Private m_oConnection As IDbConnection

    Private m_oACT As ActApplication

    ''' <summary>
    ''' Keeps the text of the most recent query after the call returns.
    ''' </summary>
    Private m_sSQL As String

    Private m_lDatabaseMode As DatabaseType

    ''' <summary>
    ''' Cache filled by TryInitCountryList; the lookup functions return empty results or -1 until it
    ''' has run.
    ''' </summary>
    Private m_oCountryList As List(Of MSGeoDatCountryItem)

#End Region

#Region " Constructor "

    Public Sub New(ByVal ACTApp As ActApplication)
        m_oACT = ACTApp
        m_oConnection = Nothing
        m_sSQL = String.Empty
        m_lDatabaseMode = DatabaseType.Undefined
        m_oCountryList = New List(Of MSGeoDatCountryItem)
    End Sub

#End Region

#Region " Public "

    ''' <summary>
    ''' Returns True only when at least one row matches; if several rows match, the outputs hold the
    ''' values of the last row read. On failure the ByRef outputs may be left unchanged or partly
    ''' set.
    ''' </summary>
    Public Function TryGetCoordinates(ByVal ZIP As String, ByVal CountryCode As Integer, ByRef dLatitude As Double, ByRef dLongitude As Double) As Boolean
        Dim oReader As IDataReader = Nothing
        ClearError()
        TryGetCoordinates = False
        If String.IsNullOrEmpty(ZIP) Then
            SetError(ResMSGeoDat.ErrMissingZIP)
        Else
            If Not TryConnect() Then GoTo CleanUp
            ' Single quotes are doubled, the usual SQL escape, so A'B becomes A''B in the query
            ' text.
            m_sSQL = String.Format( _
                ResMSGeoDat.ConstMaskSQLQueryGetCoordinates, _
                ZIP.Replace("'", "''"), _
                CountryCode)
            If Not TryGetDataReader(m_sSQL, oReader) Then GoTo CleanUp
            Dim iRecordCount As Integer
            Try
                iRecordCount = 0
                Do While oReader.Read()
                    iRecordCount += 1
                    ' The first two columns must be decimal; any other type throws and is reported
                    ' with the count of rows read so far.
                    dLatitude = CType(oReader.GetDecimal(0), Double)
                    dLongitude = CType(oReader.GetDecimal(1), Double)
                Loop
            Catch Ex As Exception
                SetError(Ex, ResMSGeoDat.ErrWhileReadingDataRecordCountIs, iRecordCount)
                GoTo CleanUp
            End Try
            If iRecordCount = 0 Then
                SetError(ResMSGeoDat.ErrNoCoordinatesFoundForZIPAndCountryCode, ZIP, CountryCode)
                GoTo CleanUp
            End If
            TryGetCoordinates = True
        End If
CleanUp:
        Disconnect()
    End Function

    ''' <summary>
    ''' Fills the list with one item per row inside the latitude and longitude bounds. A Nothing
    ''' list is created, an existing one is cleared first, so old entries never survive a call. An
    ''' empty result counts as failure.
    ''' </summary>
    Public Function TryGetZIPCountryList( _
        ByVal dMinLatitude As Double, _
        ByVal dMaxLatitude As Double, _
        ByVal dMinLongitude As Double, _
        ByVal dMaxLongitude As Double, _
        ByRef ZIPCountryList As List(Of MSGeoDatItem) _
        ) As Boolean
        Dim lCountryCode As Integer
        Dim sZIP As String
        Dim oReader As IDataReader = Nothing
        ClearError()
        TryGetZIPCountryList = False
        If ZIPCountryList Is Nothing Then
            ZIPCountryList = New List(Of MSGeoDatItem)
        Else
            ZIPCountryList.Clear()
        End If
        If Not TryConnect() Then GoTo CleanUp
        ' Number format from the invariant culture, cloned so it can be changed: a "." decimal
        ' separator keeps the query independent of the user's locale. With 5 digits, 8.5 becomes
        ' "8.50000" and 47.123456 becomes "47.12346".
        Dim oFormatInfo As NumberFormatInfo = CType(CultureInfo.CreateSpecificCulture("").NumberFormat.Clone(), NumberFormatInfo)
        oFormatInfo.NumberDecimalSeparator = "."
        oFormatInfo.NumberDecimalDigits = 5
        m_sSQL = String.Format( _
            ResMSGeoDat.ConstMaskSQLQueryGetZIPCountryList, _
            dMinLatitude.ToString("N", oFormatInfo), _
            dMaxLatitude.ToString("N", oFormatInfo), _
            dMinLongitude.ToString("N", oFormatInfo), _
            dMaxLongitude.ToString("N", oFormatInfo) _
            )
        If Not TryGetDataReader(m_sSQL, oReader) Then GoTo CleanUp
        Dim iRecordCount As Integer
        Try
            iRecordCount = 0
            Do While oReader.Read()
                iRecordCount += 1
                sZIP = oReader.GetString(0)
                lCountryCode = oReader.GetInt32(1)
                ZIPCountryList.Add(New MSGeoDatItem(sZIP, lCountryCode))
            Loop
        Catch Ex As Exception
            SetError(Ex, ResMSGeoDat.ErrWhileReadingDataRecordCountIs, iRecordCount)
            GoTo CleanUp
        End Try
        If iRecordCount = 0 Then
            SetError(ResMSGeoDat.ErrNoZIPAndCountryFoundInArea)
            GoTo CleanUp
        End If
        TryGetZIPCountryList = True
CleanUp:
        Disconnect()
    End Function

    ''' <summary>
    ''' Unlike the other query methods, an empty table still returns True; only connection, query or
    ''' read errors fail. The cache is cleared before connecting, so a failed call leaves it empty.
    ''' </summary>
    Public Function TryInitCountryList() As Boolean
        Dim iRecordCount As Integer
        Dim lCountryCode As Integer
        Dim sCountry As String
        Dim sCulture As String
        Dim oReader As IDataReader = Nothing
        TryInitCountryList = False
        ClearError()
        If m_oCountryList Is Nothing Then
            m_oCountryList = New List(Of MSGeoDatCountryItem)
        Else
            m_oCountryList.Clear()
        End If
        If Not TryConnect() Then GoTo CleanUp
        m_sSQL = String.Format(ResMSGeoDat.ConstMaskSQLQueryGetCountryList)
        If Not TryGetDataReader(m_sSQL, oReader) Then GoTo CleanUp
        Try
            iRecordCount = 0
            Do While oReader.Read()
                iRecordCount += 1
                lCountryCode = oReader.GetInt32(0)
                sCountry = oReader.GetString(1)
                sCulture = oReader.GetString(2)
                m_oCountryList.Add(New MSGeoDatCountryItem(lCountryCode, sCountry, sCulture))
            Loop
        Catch Ex As Exception
            SetError(Ex, ResMSGeoDat.ErrWhileReadingDataRecordCountIs, iRecordCount)
            GoTo CleanUp
        End Try
        TryInitCountryList = True
CleanUp:
        Disconnect()
    End Function

    ''' <summary>
    ''' Case-insensitive match on the country name; the first match wins. -1 means no match or an
    ''' empty cache.
    ''' </summary>
    Public Function GetCountryCodeFromCountry(ByVal sCountry As String) As Integer
        Dim iIndex As Integer = 0

        For iIndex = 0 To m_oCountryList.Count - 1
            If String.Compare(m_oCountryList(iIndex).Country, sCountry, True) = 0 Then
                Return m_oCountryList(iIndex).CountryCode
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' A code can have several names, one for each culture row, so all matching names are
    ''' collected.
    ''' </summary>
    Public Function GetCountryNames(ByVal lCountryCode As Integer) As List(Of String)
        Dim iIndex As Integer
        Dim oCountryList As New List(Of String)

        For iIndex = 0 To m_oCountryList.Count - 1
            If m_oCountryList(iIndex).CountryCode = lCountryCode Then
                oCountryList.Add(m_oCountryList(iIndex).Country)
            End If
        Next
        Return oCountryList
    End Function

    ''' <summary>
    ''' Same as the overload above, but also requires a case-insensitive culture match.
    ''' </summary>
    Public Function GetCountryNames(ByVal lCountryCode As Integer, ByVal sCulture As String) As List(Of String)
        Dim iIndex As Integer
        Dim oCountryList As New List(Of String)

        For iIndex = 0 To m_oCountryList.Count - 1
            If m_oCountryList(iIndex).CountryCode = lCountryCode And String.Compare(m_oCountryList(iIndex).Culture, sCulture, True) = 0 Then
                oCountryList.Add(m_oCountryList(iIndex).Country)
            End If
        Next
        Return oCountryList
    End Function

    Public Function GetCountryNamesFromCulture(ByVal sCulture As String) As List(Of String)
        Dim iIndex As Integer
        Dim oCountryList As New List(Of String)

        For iIndex = 0 To m_oCountryList.Count - 1
            If String.Compare(m_oCountryList(iIndex).Culture, sCulture, True) = 0 Then
                oCountryList.Add(m_oCountryList(iIndex).Country)
            End If
        Next
        Return oCountryList
    End Function

#End Region

#Region " Privatet "

    ''' <summary>
    ''' Access is tried first; SQL is tried only if Access fails. The Access error is cleared once
    ''' SQL succeeds, so a working fallback leaves no error behind. If both fail, the install hint
    ''' is added to the error set by the last attempt.
    ''' </summary>
    Private Function TryConnect() As Boolean
        TryConnect = False
        ClearError()
        If Not TryAccessConnection() Then
            If Not TrySQLConnection() Then
                SetError(vbCrLf & ResMSGeoDat.MsgYouMayInstallMSGeoDat)
                Exit Function
            End If
            ClearError()
            m_lDatabaseMode = DatabaseType.MSSQL
        Else
            m_lDatabaseMode = DatabaseType.MSAccess
        End If
        TryConnect = True
    End Function

    ''' <summary>
    ''' Checks connection, open state, query text and command in that order, and stops at the first
    ''' problem with its own error.
    ''' </summary>
    Private Function TryGetDataReader(ByVal SQLQuery As String, ByRef oDataReader As IDataReader) As Boolean
        Dim oCommand As IDbCommand
        TryGetDataReader = False
        If m_oConnection Is Nothing Then
            SetError(ResMSGeoDat.ErrMissingConnection)
            Exit Function
        End If
        If m_oConnection.State <> ConnectionState.Open Then
            SetError(ResMSGeoDat.ErrConnectionClosed)
            Exit Function
        End If
        If String.IsNullOrEmpty(SQLQuery) Then
            SetError(ResMSGeoDat.ErrMissingSQLQuery)
            Exit Function
        End If
        ' Needs m_lDatabaseMode to match m_oConnection, so this must run after a successful
        ' TryConnect.
        oCommand = GetCommand()
        If oCommand Is Nothing Then
            SetError(ResMSGeoDat.ErrMissingCommand)
            Exit Function
        End If
        Try
            With oCommand
                .CommandType = CommandType.Text
                .Connection = m_oConnection
                .CommandText = SQLQuery
                ' CloseConnection makes closing the reader close the connection too.
                oDataReader = .ExecuteReader(CommandBehavior.CloseConnection)
            End With
        Catch Ex As Exception
            SetError(Ex, ResMSGeoDat.ErrWhileExecutingQuery)
            Exit Function
        End Try
        If oDataReader Is Nothing Then
            SetError(ResMSGeoDat.ErrMissingDataReaderAfterExecutingQuery)
            Exit Function
        End If
        TryGetDataReader = True
    End Function

    ''' <summary>
    ''' Safe to call after any failure: it does nothing when there is no connection or it is already
    ''' closed.
    ''' </summary>
    Private Sub Disconnect()
        If Not m_oConnection Is Nothing Then
            If m_oConnection.State = ConnectionState.Open Then
                m_oConnection.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the path CommonProgramFiles\&lt;subfolder&gt;\&lt;database file&gt; and fails early
    ''' if the file is missing.
    ''' </summary>
    Private Function TryAccessConnection() As Boolean
        Dim oConnection As OleDb.OleDbConnection
        Dim sDatabaseName As String
        Dim sFullConnectionPath As String
        Dim sConnectionString As String

        TryAccessConnection = False
        sDatabaseName = String.Format(ResMSGeoDat.ConstMaskDatabaseNameAccess, ResMSGeoDat.ConstDatabaseNameMSGeoDat)
        sFullConnectionPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFiles) & _
             Path.DirectorySeparatorChar & _
             ResMSGeoDat.ConstCommonFilesSubFolderName & _
             Path.DirectorySeparatorChar & _
             sDatabaseName
        If Not File.Exists(sFullConnectionPath) Then
            SetError(ResMSGeoDat.ErrCouldNotFindFile, sFullConnectionPath)
            Exit Function
        End If
        Try
            ' A 64-bit process needs an ACE OLEDB provider. Version 12 is preferred, then 16, and
            ' the version number is inserted into the connection string. A 32-bit process uses a
            ' different connection string.
            If IsCurrentProcess64Bit() Then
                ' 64-Bit
                If Registry.ClassesRoot.OpenSubKey(ResMSGeoDat.constClassNameACEOLEDB12) IsNot Nothing Then
                    sConnectionString = String.Format(ResMSGeoDat.ConstMaskConnectionStringAccessACE, "12", sFullConnectionPath)
                ElseIf Registry.ClassesRoot.OpenSubKey(ResMSGeoDat.constClassNameACEOLEDB16) IsNot Nothing Then
                    sConnectionString = String.Format(ResMSGeoDat.ConstMaskConnectionStringAccessACE, "16", sFullConnectionPath)
                Else
                    SetError(ResMSGeoDat.ErrUnableToConnectWithAccessDatabaseXBecauseNoACEOLEDBProviderInstalled, sFullConnectionPath)
                    Exit Function
                End If
            Else
                ' 32-Bit
                sConnectionString = String.Format(ResMSGeoDat.ConstMaskConnectionStringAccess, sFullConnectionPath)
            End If
            oConnection = New OleDb.OleDbConnection
            oConnection.ConnectionString = sConnectionString
            oConnection.Open()
        Catch Ex As Exception
            SetError(Ex, ResMSGeoDat.ErrWhileConnectingToAccessDatabase, sDatabaseName)
            Exit Function
        End Try
        ' The shared field is set only after Open succeeded, so a failed attempt never replaces
        ' it.
        m_oConnection = oConnection
        TryAccessConnection = True
    End Function

    ''' <summary>
    ''' Connects to the database on the ACT framework's current host. Errors reported by the
    ''' connection object are passed on as this class's error.
    ''' </summary>
    Private Function TrySQLConnection() As Boolean
        Dim oSQLConnection As Patch.ACTDB.ACTSQLConnection
        Dim sDatabaseName As String

        TrySQLConnection = False
        sDatabaseName = ResMSGeoDat.ConstDatabaseNameMSGeoDat
        Try
            oSQLConnection = New Patch.ACTDB.ACTSQLConnection(Nothing)
            oSQLConnection.Connect(m_oACT.ActFramework.CurrentHost, sDatabaseName)
            If oSQLConnection.HasAnError Then
                SetError(oSQLConnection.ErrorMessage)
                Exit Function
            End If
        Catch Ex As Exception
            SetError(Ex, ResMSGeoDat.ErrWhileConnectiongToSQLDatabase, sDatabaseName)
            Exit Function
        End Try
        ' The field is assigned only on success, as in TryAccessConnection.
        m_oConnection = oSQLConnection.SQLConnection
        TrySQLConnection = True
    End Function

    ''' <summary>
    ''' Returns Nothing while the mode is Undefined; TryGetDataReader turns that into an error.
    ''' </summary>
    Private Function GetCommand() As IDbCommand
        Select Case m_lDatabaseMode
            Case DatabaseType.MSAccess
                Return New OleDbCommand()
            Case DatabaseType.MSSQL
                Return New SqlCommand()
            Case Else
                Return Nothing
        End Select
    End Function

#End Region

End Class

End Namespace
