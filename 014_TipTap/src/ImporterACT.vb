' Reads phone-number rows from a SQL Server database, one table family at a time, and labels each
' row with a record type and source for the call history. After construction, Start opens the
' ACTSQL connection and fixes the starting domain. Each later Read call runs QueryACTDomain for
' the current domain, leaves its rows in CurrentDataReader and their total in RecordCount, and
' advances m_CurrentDomain. Contacts, secondary contacts, companies and groups follow in enum
' order, and a final Read closes the reader and returns False. Every query returns the same column
' aliases, so callers read each domain alike.
Imports System.Runtime.InteropServices


Public Class ImporterACT
    Inherits BaseErrorMessage

#Region " Types "
    ''' <summary>
    ''' Values must stay consecutive and in this order, because Read moves on by adding 1: CONTACT
    ''' (1) is followed by SECONDARYCONTACT (2), COMPANY (3) and GROUP (4). NODOMAIN (0) marks both
    ''' "not started" and "finished".
    ''' </summary>
    Private Enum Domain
        NODOMAIN = 0
        CONTACT
        SECONDARYCONTACT
        COMPANY
        GROUP
    End Enum
#End Region

#Region " Members "

    ''' <summary>
    ''' The constructors set Database and Server, and Start opens the connection.
    ''' </summary>
    Private m_ACT As New ACTSQL
    Private m_CurrentDomain As Domain
    ''' <summary>
    ''' Holds the reader for the domain queried most recently. Each QueryACTDomain call closes and
    ''' replaces it; it is Nothing after a failed query or once the sequence ends.
    ''' </summary>
    Private m_drACT As IDataReader
    ''' <summary>
    ''' Filled from a COUNT(*) query run just before the data query over the same FROM and WHERE. It
    ''' is 0 after a failure or at the end.
    ''' </summary>
    Private m_lRecordCount As Integer
    Private m_sDataSourceName As String
    ''' <summary>
    ''' The Tag string split on ';' into name=value entries, which GetTagValueFromTags searches.
    ''' </summary>
    Private m_aTags As String()
    ''' <summary>
    ''' When non-empty, the contact, company and group queries return only the phones of this one
    ''' record ID.
    ''' </summary>
    Private m_sRecordID As String

    ''' <summary>
    ''' When empty, only non-private contacts are queried.
    ''' </summary>
    Private m_sCurrentUserID As String

#End Region

#Region " Constructors and Destructors "

    ''' <summary>
    ''' Starts the sequence at the domain that matches RecordType and filters by RecordID. Read
    ''' still moves on to every later domain, so ACTCompany yields companies and then groups. Any
    ''' other type, ACTSecondaryContact included, leaves NODOMAIN, which Start turns into CONTACT.
    ''' </summary>
    Public Sub New(ByVal SourceName As String, ByVal Server As String, ByVal Database As String, ByVal Tag As String, ByVal RecordType As CallHistoryItemTypes, ByVal RecordID As String)
        m_sDataSourceName = SourceName
        m_ACT.Database = Database
        m_ACT.Server = Server
        Select Case RecordType
            Case CallHistoryItemTypes.ACTContact
                m_CurrentDomain = ImporterACT.Domain.CONTACT
            Case CallHistoryItemTypes.ACTCompany
                m_CurrentDomain = ImporterACT.Domain.COMPANY
            Case CallHistoryItemTypes.ACTGroup
                m_CurrentDomain = ImporterACT.Domain.GROUP
            Case Else
                m_CurrentDomain = ImporterACT.Domain.NODOMAIN
        End Select
        m_aTags = Split(Tag, ";")
        m_sRecordID = RecordID

        m_sCurrentUserID = String.Empty
    End Sub

    ''' <summary>
    ''' Imports every domain with no record filter, starting at contacts once Start runs.
    ''' </summary>
    Public Sub New(ByVal SourceName As String, ByVal Server As String, ByVal Database As String, ByVal Tag As String)
        m_sDataSourceName = SourceName
        m_ACT.Database = Database
        m_ACT.Server = Server
        m_CurrentDomain = ImporterACT.Domain.NODOMAIN
        m_aTags = Split(Tag, ";")
        m_sRecordID = String.Empty

        m_sCurrentUserID = String.Empty
    End Sub

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Finds a name=value entry in the tags and returns the text after '='. The name must match the
    ''' start of the entry, case-insensitively, and the first match wins. Example: with Tag
    ''' "ACTCompanyFieldRecordLocation=CITY;x=1", asking for "ACTCompanyFieldRecordLocation" appends
    ''' '=', matches the first entry at index 0 and returns "CITY". A blank name or no match returns
    ''' DefaultValue.
    ''' </summary>
    Private Function GetTagValueFromTags(ByVal ValueName As String, ByVal DefaultValue As String) As String
        Dim lCount As Integer = m_aTags.Length
        If lCount = 0 Then  'No tag's so no default value
            Return DefaultValue
        End If

        ValueName = ValueName.Trim
        If ValueName.Length = 0 Then
            Return DefaultValue
        End If

        ' Appending '=' stops a name from matching a longer tag name that merely begins with it.
        If ValueName.Substring(ValueName.Length - 1, 1) <> "=" Then
            ValueName = ValueName & "="
        End If

        For x As Integer = 0 To lCount - 1
            ' An IndexOf result of 0 means the name sits at the start of the entry; a match
            ' anywhere inside the entry does not count.
            If m_aTags(x).ToLower.IndexOf(ValueName.ToLower) = 0 Then
                'We have the tag ... so return the value
                Return m_aTags(x).Substring(ValueName.Length)
            End If
        Next

        'We have not found the tag ... so return the default value
        Return DefaultValue

    End Function

    ''' <summary>
    ''' Shows progress on the global splash screen when one exists. With the default arguments it
    ''' resets the bar to 0 of 100. Maximum is set before Value because a ProgressBar rejects a
    ''' Value above its current Maximum.
    ''' </summary>
    Private Sub PrintStatus(ByVal Message As String, Optional ByVal CurrentValue As Integer = 0, Optional ByVal MaxValue As Integer = 100)
        If Not g_frmSplashScreen Is Nothing Then
            g_frmSplashScreen.ProgressBar.Maximum = MaxValue
            g_frmSplashScreen.ProgressBar.Value = CurrentValue
            ' An empty message updates only the bar.
            If Message.Length > 0 Then
                g_frmSplashScreen.PrintStatus(Message)
            End If
        End If
    End Sub

#End Region

#Region " Public Properties "

    Public ReadOnly Property CurrentDataReader() As IDataReader
        Get
            'Return the current datareader
            Return m_drACT
        End Get
    End Property

    Public ReadOnly Property RecordCount() As Integer
        Get
            Return m_lRecordCount
        End Get
    End Property

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Must run before Read, which checks IsConnected before it queries anything. If the connection
    ''' fails, the error is recorded, but the user lookup still runs and fills m_sCurrentUserID for
    ''' the contact filters.
    ''' </summary>
    Public Sub Start()
        ClearError()
        m_ACT.Connect()
        If m_ACT.HasAnError Then
            SetError(String.Format(ImporterACTRes.CantConnectToACTDatabaseOnServer, m_ACT.Database, m_ACT.Server) & ControlChars.NewLine & m_ACT.ErrorMessage)
        Else
            If m_CurrentDomain = ImporterACT.Domain.NODOMAIN Then
                'Start with contacts
                m_CurrentDomain = ImporterACT.Domain.CONTACT
            End If
        End If

        Me.TryGetCurrentUserIDFromRunningACTAppilcation()
    End Sub

    'Checks if the record is found with the query ...
    Public Function Read() As Boolean
        'Move to the next record
        Dim bQueryNextDomain As Boolean
        Dim bReturnValue As Boolean

        ClearError()
        ' With no connection, the sequence ends at once and the reader is left untouched.
        If Not m_ACT.IsConnected() Then
            m_CurrentDomain = ImporterACT.Domain.NODOMAIN   'Exit
            Return False
        End If

        ' Any domain other than NODOMAIN means a query is still due. Its rows, or its failure,
        ' stay in m_drACT and m_lRecordCount for the caller.
        bQueryNextDomain = (m_CurrentDomain <> ImporterACT.Domain.NODOMAIN)
        If bQueryNextDomain Then
            'This means at least the contact domain must be queried
            QueryACTDomain()
        End If

        bReturnValue = False
        ' Returns True once per domain, even when that domain's query failed; in that case
        ' CurrentDataReader is Nothing, RecordCount is 0 and the error is set. Example starting at
        ' CONTACT: four calls return True (contacts, secondary contacts, companies, groups) and
        ' the fifth returns False.
        Select Case m_CurrentDomain
            Case ImporterACT.Domain.CONTACT, ImporterACT.Domain.SECONDARYCONTACT, ImporterACT.Domain.COMPANY

                ' Moves to the next enum value, ready for the following call.
                m_CurrentDomain = m_CurrentDomain + 1
                bReturnValue = True

            ' Group rows are handed out on this call, and NODOMAIN makes the next call end the
            ' sequence.
            Case ImporterACT.Domain.GROUP
                m_CurrentDomain = ImporterACT.Domain.NODOMAIN
                bReturnValue = True

            Case ImporterACT.Domain.NODOMAIN
                ' The last domain's reader is released here, not in the GROUP branch, because the
                ' caller is still reading it after that call returns.
                If Not (m_drACT Is Nothing) Then
                    Try
                        m_drACT.Close()
                    Catch ex As Exception
                        ' Ignore errors
                    End Try
                    m_drACT = Nothing
                End If
                m_lRecordCount = 0
        End Select

        Return bReturnValue

    End Function


    ''' <summary>
    ''' Builds the SELECT, FROM and WHERE parts for m_CurrentDomain, counts the matching rows, then
    ''' opens the data reader. Contacts, companies and groups share one shape: phone rows joined
    ''' through TBL_SYSCOLUMN to the domain table on its {table}ID column. For these three, the
    ''' location column comes from a tag or a default.
    ''' </summary>
    Private Sub QueryACTDomain()
        Dim sQueryFields As String = String.Empty
        Dim sQueryFrom As String = String.Empty
        Dim sQueryWhere As String = String.Empty
        Dim sTable As String = String.Empty
        Dim sNameField As String = String.Empty
        Dim sTagName As String
        Dim sTagDefaultValue As String
        Dim lRecordType As CallHistoryItemTypes

        Select Case m_CurrentDomain
            Case ImporterACT.Domain.CONTACT
                sTable = "CONTACT"
                sNameField = "FULLNAME"
                sTagName = "ACTContactFieldRecordLocation"
                sTagDefaultValue = "COMPANYNAME"
                lRecordType = CallHistoryItemTypes.ACTContact

                ' {2} is the location column taken from the tags, COMPANYNAME by default. {3} is
                ' the numeric record type, and {4} is the data source name with single quotes
                ' doubled so it stays one SQL string literal.
                sQueryFields = String.Format("dbo.TBL_PHONE.NUMBERDISPLAY AS CallNumber, dbo.TBL_PHONE.COUNTRYCODE AS CallCountryCode, dbo.TBL_PHONE.{0}ID AS RecordID, dbo.TBL_{0}.{1} AS RecordName, dbo.TBL_{0}.{2} AS RecordLocation, {3} AS RecordType, '{4}' AS RecordSource, dbo.TBL_SYSCOLUMN.DISPLAYNAME AS RecordPhoneField ", sTable, sNameField, GetTagValueFromTags(sTagName, sTagDefaultValue), CInt(lRecordType), m_sDataSourceName.Replace("'", "''"))
                sQueryFrom = String.Format("dbo.TBL_SYSTABLE INNER JOIN dbo.TBL_SYSCOLUMN ON dbo.TBL_SYSTABLE.TABLEID = dbo.TBL_SYSCOLUMN.TABLEID INNER JOIN dbo.TBL_PHONE ON dbo.TBL_SYSCOLUMN.REF_TYPEID = dbo.TBL_PHONE.TYPEID INNER JOIN dbo.TBL_{0} ON dbo.TBL_PHONE.{0}ID = dbo.TBL_{0}.{0}ID ", sTable)
                ' Keeps only phone rows that have a domain ID, joined to system columns with
                ' DATATYPEID 17 on the matching table.
                sQueryWhere = String.Format("(Not (dbo.TBL_PHONE.{0}ID Is NULL)) And (dbo.TBL_SYSCOLUMN.DATATYPEID = 17) And (dbo.TBL_SYSTABLE.TABLENAME = N'TBL_{0}')", sTable)

                '' Hide private records when a current ACT User ID cannot be found
                sQueryWhere &= " AND (dbo.TBL_CONTACT.TYPENUM <> 2) "

                ' With no user ID, only public contacts are returned. With one, private contacts
                ' managed by that user are included too.
                If String.IsNullOrEmpty(Me.m_sCurrentUserID) Then
                    sQueryWhere &= " AND (dbo.TBL_CONTACT.ISPRIVATE = 0) "
                Else
                    sQueryWhere &= String.Format(" AND ((dbo.TBL_CONTACT.ISPRIVATE = 0) OR ((dbo.TBL_CONTACT.MANAGEUSERID = '{0}') AND (dbo.TBL_CONTACT.ISPRIVATE = 1))) ", Me.m_sCurrentUserID.Replace("'", "''"))
                End If

                ' For a single-record import, the ID is quoted as a string literal with its quotes
                ' doubled.
                If Not String.IsNullOrEmpty(m_sRecordID) Then
                    sQueryWhere = sQueryWhere & String.Format(" And dbo.TBL_PHONE.{0}ID='{1}'", sTable, m_sRecordID.Replace("'", "''"))
                End If

            Case ImporterACT.Domain.SECONDARYCONTACT
                sTable = "SECONDARYCONTACT"
                ' We must combine both the primary and the secondary
                ' contacts !!!!!!!!!!!!!!!
                ' This is done by using the contact database but
                ' use the ID's from the secondary database which are
                ' the same as the contact database. That way we get
                ' everuything in one record for the utility.
                lRecordType = CallHistoryItemTypes.ACTSecondaryContact

                ' Name and location are fixed to FULLNAME and COMPANYNAME here, with no tag
                ' lookup. RecordID comes from TBL_SECONDARY.CONTACTID, while the phone rows belong
                ' to the contact matched through SECONDARYID. This branch applies no m_sRecordID
                ' filter.
                sQueryFields = String.Format("dbo.TBL_PHONE.NUMBERDISPLAY AS CallNumber, dbo.TBL_PHONE.COUNTRYCODE AS CallCountryCode, dbo.TBL_SECONDARY.CONTACTID AS RecordID, dbo.TBL_CONTACT.FULLNAME AS RecordName, dbo.TBL_CONTACT.COMPANYNAME AS RecordLocation, {0} AS RecordType, '{1}' AS RecordSource, dbo.TBL_SYSCOLUMN.DISPLAYNAME AS RecordPhoneField", CInt(lRecordType), m_sDataSourceName.Replace("'", "''"))
                sQueryFrom = String.Format("dbo.TBL_SYSTABLE INNER JOIN dbo.TBL_SYSCOLUMN ON dbo.TBL_SYSTABLE.TABLEID = dbo.TBL_SYSCOLUMN.TABLEID INNER JOIN dbo.TBL_PHONE ON dbo.TBL_SYSCOLUMN.REF_TYPEID = dbo.TBL_PHONE.TYPEID INNER JOIN dbo.TBL_CONTACT ON dbo.TBL_PHONE.CONTACTID = dbo.TBL_CONTACT.CONTACTID INNER JOIN dbo.TBL_SECONDARY ON dbo.TBL_CONTACT.CONTACTID = dbo.TBL_SECONDARY.SECONDARYID")
                sQueryWhere = String.Format("(NOT (dbo.TBL_PHONE.CONTACTID IS NULL)) AND (dbo.TBL_SYSCOLUMN.DATATYPEID = 17) AND (dbo.TBL_SYSTABLE.TABLENAME = N'TBL_CONTACT')")

                '' Hide private records when a current ACT User ID cannot be found
                If String.IsNullOrEmpty(Me.m_sCurrentUserID) Then
                    sQueryWhere &= " AND (dbo.TBL_CONTACT.ISPRIVATE = 0) "
                Else
                    sQueryWhere &= String.Format(" AND ((dbo.TBL_CONTACT.ISPRIVATE = 0) OR ((dbo.TBL_CONTACT.MANAGEUSERID = '{0}') AND (dbo.TBL_CONTACT.ISPRIVATE = 1))) ", Me.m_sCurrentUserID.Replace("'", "''"))
                End If

            ' Same shape as the contact query, with the location defaulting to REGION and no
            ' private-record filter.
            Case ImporterACT.Domain.COMPANY
                sTable = "COMPANY"
                sNameField = "NAME"
                sTagName = "ACTCompanyFieldRecordLocation"
                sTagDefaultValue = "REGION"
                lRecordType = CallHistoryItemTypes.ACTCompany

                sQueryFields = String.Format("dbo.TBL_PHONE.NUMBERDISPLAY AS CallNumber, dbo.TBL_PHONE.COUNTRYCODE AS CallCountryCode, dbo.TBL_PHONE.{0}ID AS RecordID, dbo.TBL_{0}.{1} AS RecordName, dbo.TBL_{0}.{2} AS RecordLocation, {3} AS RecordType, '{4}' AS RecordSource, dbo.TBL_SYSCOLUMN.DISPLAYNAME AS RecordPhoneField ", sTable, sNameField, GetTagValueFromTags(sTagName, sTagDefaultValue), CInt(lRecordType), m_sDataSourceName.Replace("'", "''"))
                sQueryFrom = String.Format("dbo.TBL_SYSTABLE INNER JOIN dbo.TBL_SYSCOLUMN ON dbo.TBL_SYSTABLE.TABLEID = dbo.TBL_SYSCOLUMN.TABLEID INNER JOIN dbo.TBL_PHONE ON dbo.TBL_SYSCOLUMN.REF_TYPEID = dbo.TBL_PHONE.TYPEID INNER JOIN dbo.TBL_{0} ON dbo.TBL_PHONE.{0}ID = dbo.TBL_{0}.{0}ID ", sTable)
                sQueryWhere = String.Format("(Not (dbo.TBL_PHONE.{0}ID Is NULL)) And (dbo.TBL_SYSCOLUMN.DATATYPEID = 17) And (dbo.TBL_SYSTABLE.TABLENAME = N'TBL_{0}')", sTable)
                If Not String.IsNullOrEmpty(m_sRecordID) Then
                    sQueryWhere = sQueryWhere & String.Format(" And dbo.TBL_PHONE.{0}ID='{1}'", sTable, m_sRecordID.Replace("'", "''"))
                End If

            ' The location defaults to DESCRIPTION. As with companies, no private-record filter is
            ' added.
            Case ImporterACT.Domain.GROUP
                sTable = "GROUP"
                sNameField = "NAME"
                sTagName = "ACTGroupFieldRecordLocation"
                sTagDefaultValue = "DESCRIPTION"
                lRecordType = CallHistoryItemTypes.ACTGroup

                sQueryFields = String.Format("dbo.TBL_PHONE.NUMBERDISPLAY AS CallNumber, dbo.TBL_PHONE.COUNTRYCODE AS CallCountryCode, dbo.TBL_PHONE.{0}ID AS RecordID, dbo.TBL_{0}.{1} AS RecordName, dbo.TBL_{0}.{2} AS RecordLocation, {3} AS RecordType, '{4}' AS RecordSource, dbo.TBL_SYSCOLUMN.DISPLAYNAME AS RecordPhoneField ", sTable, sNameField, GetTagValueFromTags(sTagName, sTagDefaultValue), CInt(lRecordType), m_sDataSourceName.Replace("'", "''"))
                sQueryFrom = String.Format("dbo.TBL_SYSTABLE INNER JOIN dbo.TBL_SYSCOLUMN ON dbo.TBL_SYSTABLE.TABLEID = dbo.TBL_SYSCOLUMN.TABLEID INNER JOIN dbo.TBL_PHONE ON dbo.TBL_SYSCOLUMN.REF_TYPEID = dbo.TBL_PHONE.TYPEID INNER JOIN dbo.TBL_{0} ON dbo.TBL_PHONE.{0}ID = dbo.TBL_{0}.{0}ID ", sTable)
                sQueryWhere = String.Format("(Not (dbo.TBL_PHONE.{0}ID Is NULL)) And (dbo.TBL_SYSCOLUMN.DATATYPEID = 17) And (dbo.TBL_SYSTABLE.TABLENAME = N'TBL_{0}')", sTable)
                If Not String.IsNullOrEmpty(m_sRecordID) Then
                    sQueryWhere = sQueryWhere & String.Format(" And dbo.TBL_PHONE.{0}ID='{1}'", sTable, m_sRecordID.Replace("'", "''"))
                End If

        End Select
        PrintStatus(String.Format(ImporterACTRes.QueryACTData, sTable))
        'Query the current domain
        If Not (m_drACT Is Nothing) Then
            ' Closes any reader left from the previous domain first. Close errors are ignored
            ' because the reader is discarded either way.
            Try
                m_drACT.Close()
            Catch ex As Exception
                ' Ignore errors
            End Try
            m_drACT = Nothing
        End If

        'First get the number of records   Must use alias otherwise challenge error!!!!!!!!!!!!!!!!!!
        m_drACT = m_ACT.GetSQLQueryAsDataReader(String.Format("Select {0} From {1} Where {2}", "COUNT(*)", sQueryFrom, sQueryWhere))
        If m_ACT.HasAnError Then
            SetError(String.Format(ImporterACTRes.CantQueryACTData, sTable) & ControlChars.NewLine & m_ACT.ErrorMessage)
        Else
            ' COUNT(*) yields one row. Its value is stored, and that reader is closed before
            ' m_drACT is reassigned to the data query.
            If m_drACT.Read Then
                m_lRecordCount = m_drACT.GetInt32(0)
                m_drACT.Close()
                'Query the database
                m_drACT = m_ACT.GetSQLQueryAsDataReader(String.Format("Select {0} From {1} Where {2}", sQueryFields, sQueryFrom, sQueryWhere))
                If m_ACT.HasAnError Then
                    SetError(String.Format(ImporterACTRes.CantQueryACTData, sTable) & ControlChars.NewLine & m_ACT.ErrorMessage)
                Else
                    'OK everything fine
                    Return
                End If
            End If
        End If

        ' Reached after any query error, or when the count query returned no row; the latter sets
        ' no error. Dropping the reader and zeroing the count makes the domain look empty to
        ' callers.
        If Not (m_drACT Is Nothing) Then
            Try
                m_drACT.Close()
            Catch ex As Exception
                ' Ignore errors
            End Try
            m_drACT = Nothing
        End If
        m_lRecordCount = 0
    End Sub

    ''' <summary>
    ''' Fills m_sCurrentUserID only when the desktop application is installed and running, and both
    ''' its current database and server names appear, case-insensitively, inside m_sDataSourceName.
    ''' Example: a source name containing "Sales" and "SRV1" matches database Sales on server SRV1.
    ''' Because the function returns True in every case, callers can tell the outcome only from
    ''' m_sCurrentUserID.
    ''' </summary>
    Private Function TryGetCurrentUserIDFromRunningACTAppilcation() As Boolean
        Dim bReturnValue As Boolean = False

        ' Clearing the ID first means a repeated Start never keeps an ID from an earlier run.
        Me.m_sCurrentUserID = String.Empty

        Dim oACT As New ACTApplication(String.Empty)

        ' Only when ACT is running
        If oACT.IsInstalled AndAlso oACT.IsACTRunning Then
            Dim sCurrentDatabase As String = oACT.CurrentDatabase

            ' The ACT database name must be known and
            ' the query must run against the currently open ACT database
            If (Not String.IsNullOrEmpty(sCurrentDatabase)) AndAlso (Me.m_sDataSourceName.ToLower.IndexOf(sCurrentDatabase.ToLower) >= 0) Then
                Dim sCurrentServer As String = oACT.CurrentServer

                ' The SQL/MSDE Server name must be known and
                ' the query must run against the ACT database on the currently known SQL/MSDE server
                If (Not String.IsNullOrEmpty(sCurrentServer)) AndAlso (Me.m_sDataSourceName.ToLower.IndexOf(sCurrentServer.ToLower) >= 0) Then
                    Me.m_sCurrentUserID = oACT.GetCurrentUserGUID()
                End If
            End If
        End If

        bReturnValue = True

        ' Release the ACTApplication instance
        oACT = Nothing

        Return bReturnValue
    End Function

#End Region

End Class
