' Keeps a call history in three places kept in step: an in-memory CallHistoryList, an optional
' WinForms ListView, and a Jet table reached through OLE DB, with ADOX and JRO used to create,
' verify and compact the database file. The constructor prepares the file, Load fills the list
' from the table and closes calls left in transient states, and ShowInListView builds columns and
' rows for whatever ListView was assigned. Public add, update and remove methods change the list
' first, then the ListView, then the database, and each database write opens a fresh connection
' through Connect. Column names, types, display text and keys come from AttributeDataMapping
' attributes read by reflection on CallHistoryItem. Failures are recorded through the inherited
' SetError rather than thrown.
Imports System.Data.OleDb

Public Class CallHistoryManager
    Inherits BaseErrorMessage
    ''' <summary>
    ''' File name part of the database path; CompactDatabase prefixes it with New_ to name the
    ''' temporary compacted copy beside the original.
    ''' </summary>
    Private m_sDatabaseName As String
    ''' <summary>
    ''' Folder of the database path; the constructor creates it when absent, and CompactDatabase
    ''' writes its temporary copy there.
    ''' </summary>
    Private m_sDatabaseFolder As String
    Private m_sDatabasePath As String
    ''' <summary>
    ''' Jet OLE DB connection string built from cMaskConnectionString and the path; the OLE DB,
    ''' ADODB and ADOX calls all open the file through this same string.
    ''' </summary>
    Private m_sConnectionString As String
    ''' <summary>
    ''' Name of the main call table, used by every generated SQL statement and by the schema check;
    ''' the enum lookup tables are named from their types instead.
    ''' </summary>
    Private m_sTableCall As String
    Private m_sErrorMessage As String
    ''' <summary>
    ''' Masks filled with String.Format: {0} is the path or table name, and the later placeholders
    ''' take the comma-joined field lists, values or criteria built by reflection.
    ''' </summary>
    Private cMaskConnectionString As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0};"
    Private cMaskSQLInsert As String = "Insert Into {0} ({1}) Values ({2})"
    Private cMaskSQLUpdate As String = "Update {0} Set {1} Where {2}"
    Private cMaskSQLDelete As String = "Delete From {0} Where {1}"
    ''' <summary>
    ''' In-memory call list that the other stores follow: Load rebuilds it from the table, and add,
    ''' update and remove change it before the ListView and the database.
    ''' </summary>
    Private m_CallList As New CallHistoryList
    ''' <summary>
    ''' Single OLE DB connection shared by Connect, Disconnect, GetSQLQuery and ExcuteSQLCommand;
    ''' Connect replaces it every time, so at most one is open.
    ''' </summary>
    Private m_Connection As System.Data.OleDb.OleDbConnection
    ''' <summary>
    ''' Optional ListView; every path that reaches it checks for Nothing first, so the manager also
    ''' works with no UI attached.
    ''' </summary>
    Private m_ListView As System.Windows.Forms.ListView

    ''' <summary>
    ''' Derives the file name, folder and connection string from DatabaseFile, then prepares the
    ''' file: a missing file is created with its tables, while an existing one is checked against
    ''' CallHistoryItem's mapping and then compacted. Failures in the guarded steps are recorded
    ''' through SetError and end construction early instead of escaping as exceptions, so the error
    ''' state afterwards tells whether a setup step failed.
    ''' </summary>
    Public Sub New(ByVal DatabaseFile As String, ByVal Table As String)
        MyBase.New()
        Me.ClearError()
        ClearLog()
        SetError("Start")

        Me.ClearError()

        m_sDatabasePath = DatabaseFile
        m_sDatabaseName = System.IO.Path.GetFileName(m_sDatabasePath)
        m_sDatabaseFolder = System.IO.Path.GetDirectoryName(m_sDatabasePath)
        m_sConnectionString = String.Format(cMaskConnectionString, m_sDatabasePath)
        m_sTableCall = Table

        ' Creating the folder first gives CreateDatabase a place to write the file; a failure here
        ' stops before any database work.
        If System.IO.Directory.Exists(m_sDatabaseFolder) = False Then
            Try
                System.IO.Directory.CreateDirectory(m_sDatabaseFolder)
            Catch ex As Exception
                SetError(String.Format(CallHistoryManagerRes.CantCreateDatabaseFolder, m_sDatabaseFolder, m_sDatabaseName) & ex.Message)
                Exit Sub
            End Try
        End If

        ' A missing file gets a fresh schema; CreateDatabase returns False after recording its own
        ' error, and the early exit leaves that message in place.
        If System.IO.File.Exists(m_sDatabasePath) = False Then
            Try
                If Me.CreateDatabase() = False Then
                    Exit Sub
                End If
            Catch ex As Exception
                SetError(CallHistoryManagerRes.CantLoadHistoryList & vbCrLf & ex.Message)
            End Try
        Else
            Try
                ' An existing file must hold the call table, the three enum tables and every
                ' mapped column with the expected ADO type; any mismatch returns False with the
                ' error already set, and compaction is then skipped.
                If Me.CheckDatabase() = False Then
                    Exit Sub
                End If
            Catch ex As Exception
                SetError(CallHistoryManagerRes.CantLoadHistoryList & vbCrLf & ex.Message)
                Exit Sub
            End Try
            Try
                ' Compaction runs only on a file that passed the check. When it fails the user
                ' decides: Yes clears the error so construction counts as successful, No leaves
                ' the error set for the caller to see.
                If Me.CompactDatabase() = False Then
                    If MsgBox(Me.ErrorMessage & vbCrLf & CallHistoryManagerRes.ShouldProgramContinue, MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        Me.ClearError()
                    End If
                End If
            Catch ex As Exception
                SetError(CallHistoryManagerRes.CantLoadHistoryList & vbCrLf & ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Reports progress on the global splash screen when one exists and does nothing otherwise.
    ''' Maximum is set before Value so that, for example, step 3 of 5 is in range even when the
    ''' previous maximum was smaller.
    ''' </summary>
    Private Sub PrintStatus(ByVal Message As String, Optional ByVal CurrentValue As Integer = 0, Optional ByVal MaxValue As Integer = 100)
        If Not g_frmSplashScreen Is Nothing Then
            g_frmSplashScreen.ProgressBar.Maximum = MaxValue
            g_frmSplashScreen.ProgressBar.Value = CurrentValue
            g_frmSplashScreen.PrintStatus(Message)
        End If
    End Sub

    ''' <summary>
    ''' ListView to mirror the list into; assign it before ShowInListView, since while it is Nothing
    ''' all ListView updates do nothing.
    ''' </summary>
    Public Property ListView() As System.Windows.Forms.ListView
        Get
            Return m_ListView
        End Get
        Set(ByVal Value As System.Windows.Forms.ListView)
            m_ListView = Value
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds the in-memory list from every row of the call table, mapping columns to
    ''' CallHistoryItem properties by name through reflection. Calls stored in Connected, OnHold,
    ''' NewIncoming or NewOutgoing states get a final state, and calls older than the configured age
    ''' are dropped; both kinds of change are written back row by row after reading. An empty table
    ''' yields one sample entry held only in memory.
    ''' </summary>
    Public Sub Load()
        Dim r As OleDbDataReader
        Dim i As Integer
        Dim lColumnIndex As Integer
        Dim lAttibuteDataMapping As AttributeDataMapping
        Dim oPropertyInfo As System.Reflection.PropertyInfo
        Dim oItem As CallHistoryItem
        Dim oValue As Object
        Dim Remove As New ArrayList ' List of CallIDs that must be removed from datastore and UI
        Dim Change As New ArrayList ' List of CallIDs that have to be change from "UnAnswered" to "Missed" or something

        Me.LogMessage("Load")
        ' Load opens the shared connection itself and leaves it open; the reader depends on it
        ' until the loop ends, and the later database writes replace it through Connect.
        Me.Connect()
        If Me.IsConnected = False Then
            SetError(CallHistoryManagerRes.CantLoadHistoryList)
            Exit Sub
        End If

        r = Me.GetSQLQuery("Select * From " & m_sTableCall)
        ' Or evaluates both sides, so a Nothing reader or an error recorded by GetSQLQuery ends
        ' the load before the list is cleared, and the previous list stays as it was.
        If r Is Nothing Or Me.HasAnError Then
            SetError(CallHistoryManagerRes.CantLoadHistoryList)
            Exit Sub
        End If

        m_CallList.Clear()
        If r.HasRows Then
            Do While r.Read
                oItem = New CallHistoryItem

                ' Define the State as New History Item, because otherwise the next step leads to trouble
                ' In the following step we check if a call with to the same time the same calleddata should be added. 
                ' In this step we siply remove the state to free the algorithm from doing things it should not do.
                oItem.CallState = CallHistoryItemStates.NewIncoming

                ' Only properties flagged IsDB are read, each located by its own name as the
                ' column name, which is how GetADOTableFromObject named the columns when the table
                ' was created.
                For Each oPropertyInfo In oItem.GetType.GetProperties()
                    lAttibuteDataMapping = GetAttributeDataMappingFromProperty(oPropertyInfo)
                    If lAttibuteDataMapping.IsDB Then
                        lColumnIndex = r.GetOrdinal(oPropertyInfo.Name)
                        If lColumnIndex < 0 Then
                            SetError(String.Format(CallHistoryManagerRes.FieldNotInSQLQuery, oPropertyInfo.Name, r.ToString))
                            SetError(CallHistoryManagerRes.CantLoadHistoryList)
                            Exit Sub
                        End If

                        ' NULL columns are skipped, so the property keeps its constructor default,
                        ' and CallState keeps the NewIncoming set above when its column is NULL.
                        If r.IsDBNull(lColumnIndex) = False Then
                            ' Enum columns hold the underlying number; Enum.IsDefined rejects a
                            ' number with no member, which aborts the load at that row and leaves
                            ' only the rows read before it in the list. Other types go through
                            ' Convert.ChangeType to the property's type.
                            If oPropertyInfo.PropertyType.IsEnum Then
                                oValue = r.GetValue(lColumnIndex)
                                If System.Enum.IsDefined(oPropertyInfo.PropertyType, oValue) Then
                                    oValue = System.Enum.ToObject(oPropertyInfo.PropertyType, oValue)
                                Else
                                    SetError(String.Format(CallHistoryManagerRes.BadEnumerationValueInField, oValue.ToString, oPropertyInfo.Name))
                                    SetError(CallHistoryManagerRes.CantLoadHistoryList)
                                    Exit Sub
                                End If
                            Else
                                oValue = Convert.ChangeType(r.GetValue(lColumnIndex), oPropertyInfo.PropertyType)
                            End If
                            oPropertyInfo.SetValue(oItem, oValue, Nothing)
                        End If
                    End If
                Next

                ' A Connected or OnHold row is finalized by direction: incoming becomes
                ' Call_Received, outgoing or unknown becomes Call_Completed, and the end date is
                ' set to the start date, giving a zero duration.
                If (oItem.CallState = CallHistoryItemStates.Connected) Or (oItem.CallState = CallHistoryItemStates.OnHold) Then
                    Select Case oItem.CallDirection
                        Case CallHistoryItemDirection.Incoming
                            oItem.CallState = CallHistoryItemStates.Call_Received
                        Case CallHistoryItemDirection.Outgoing
                            oItem.CallState = CallHistoryItemStates.Call_Completed
                        Case CallHistoryItemDirection.Unknown
                            oItem.CallState = CallHistoryItemStates.Call_Completed
                        ' A direction outside the three members leaves the state unchanged, yet
                        ' the ID is still queued for a database update below.
                        Case Else
                            ' Unknown enum state
                    End Select
                    oItem.CallEndDate = oItem.CallStartDate
                    Change.Add(oItem.CallID)
                    LogMessage("Call from '{0}' with state '{1}' dropped automatically.", oItem.CallStartDate, oItem.CallState)
                End If
                ' Rows still in a New state, including rows whose CallState column was NULL,
                ' become Call_Ignored when incoming, Call_Attempted when outgoing or
                ' Call_Completed when unknown. The two blocks never both fire for one row, because
                ' the first never produces a New state.
                If (oItem.CallState = CallHistoryItemStates.NewIncoming) Or (oItem.CallState = CallHistoryItemStates.NewOutgoing) Then
                    Select Case oItem.CallDirection
                        Case CallHistoryItemDirection.Incoming
                            oItem.CallState = CallHistoryItemStates.Call_Ignored
                        Case CallHistoryItemDirection.Outgoing
                            oItem.CallState = CallHistoryItemStates.Call_Attempted
                        Case CallHistoryItemDirection.Unknown
                            oItem.CallState = CallHistoryItemStates.Call_Completed
                        Case Else
                            ' Unknown enum state
                    End Select
                    oItem.CallEndDate = oItem.CallStartDate
                    Change.Add(oItem.CallID)
                    LogMessage("Call from '{0}' with state '{1}' dropped automatically.", oItem.CallStartDate, oItem.CallState)
                End If

                ' A RemoveOldCalls setting of -1 or less turns pruning off. Otherwise whole
                ' elapsed days are compared: with 30, a call started 30 days and 2 hours ago has
                ' Days = 30 and is removed, while one started 29 days and 23 hours ago is kept. A
                ' setting of 0 removes every call whose start is not in the future.
                If g_Configuration.FormTipTap.RemoveOldCalls > -1 Then
                    Dim lDiff As TimeSpan = Now().Subtract(oItem.CallStartDate)
                    If lDiff.Days >= g_Configuration.FormTipTap.RemoveOldCalls Then
                        Remove.Add(oItem.CallID)
                        ' A pruned call never enters the list, so its pending state update is
                        ' withdrawn; this keeps every ID left in Change present in m_CallList for
                        ' the lookup further down. ArrayList.Remove does nothing when the ID was
                        ' not queued.
                        Change.Remove(oItem.CallID)
                    Else
                        m_CallList.Add(oItem)
                    End If
                Else
                    m_CallList.Add(oItem)
                End If
            Loop
            ' Deletions run after the reader loop has finished, with progress shown as position
            ' and total, for example 2 of 5; each delete reconnects through Connect, which closes
            ' the connection the reader used.
            If Remove.Count > 0 Then
                For i = 0 To Remove.Count - 1
                    PrintStatus(String.Format(CallHistoryManagerRes.RemovingOldCallHistoryItems, (i + 1).ToString, Remove.Count.ToString), i + 1, Remove.Count)
                    Me.RemoveHistoryItemFromDatabase(CType(Remove.Item(i), System.Guid))
                Next
            End If
            ' Each queued ID is looked up in the rebuilt list, and its whole row is rewritten with
            ' the final state and end date set above.
            If Change.Count > 0 Then
                For i = 0 To Change.Count - 1
                    PrintStatus(String.Format(CallHistoryManagerRes.UpdateChangedCallHistoryItems, (i + 1).ToString, Change.Count.ToString), i + 1, Change.Count)
                    Me.UpdateHistoryItemInDatabase(m_CallList.Item(CType(Change.Item(i), System.Guid)))
                Next
            End If
        Else
            ' With an empty table a single sample item is shown: an incoming completed call whose
            ' values come from resources, started 11 minutes 34 seconds before now and ending now.
            ' It is added to the list only and is not written to the database.
            oItem = New CallHistoryItem
            With oItem
                .CallID = System.Guid.NewGuid
                .CallNumber = CallHistoryManagerRes.DalraRelPhone
                .CallCountryCode = CallHistoryManagerRes.DalraRelCountryCode
                .CallCountry = CallHistoryManagerRes.DalraRelCountry
                .CallAreaCode = CallHistoryManagerRes.DalraRelAreaCode
                .CallArea = CallHistoryManagerRes.DalraRelCity
                .CallDirection = CallHistoryItemDirection.Incoming
                .CallState = CallHistoryItemStates.Call_Completed
                .CallStartDate = Now.Subtract(New TimeSpan(0, 11, 34))
                .CallEndDate = Now
                .RecordType = CallHistoryItemTypes.Unkown
                .RecordName = CallHistoryManagerRes.DalraRelName
                .RecordLocation = CallHistoryManagerRes.DalraRelCity
                .RecordDescription = CallHistoryManagerRes.DalraRelDescription
            End With
            m_CallList.Add(oItem)
        End If
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return m_CallList.Count
        End Get
    End Property

    ''' <summary>
    ''' Clears the ListView, columns included, and rebuilds it: headers follow the configured column
    ''' list, each matched to a display-flagged and checked property of a sample CallHistoryItem,
    ''' then one row is added per list item. BeginUpdate and EndUpdate bracket the work to hold back
    ''' redraws, and columns are sized at the end.
    ''' </summary>
    Public Sub ShowInListView()
        If m_ListView Is Nothing Then Exit Sub

        Dim iTotal As Integer
        Dim iCount As Integer
        Dim lAttibuteDataMapping As AttributeDataMapping
        Dim oItem As CallHistoryItem
        Dim oColI As TipTap.Configuration.Settings.ColumnItem
        Dim oCH As ExtendedColumnHeader
        Dim oPropertyInfo As System.Reflection.PropertyInfo
        Dim oLV As System.Windows.Forms.ListView

        oLV = m_ListView
        oLV.Clear()
        oLV.BeginUpdate()

        oItem = New CallHistoryItem
        ' The configured column list drives the outer loop, so its order becomes the column order;
        ' a configured name without a matching, display-flagged and checked property gets no
        ' column.
        For Each oColI In g_Configuration.LVCallHistory.Columns
            For Each oPropertyInfo In oItem.GetType.GetProperties()
                lAttibuteDataMapping = GetAttributeDataMappingFromProperty(oPropertyInfo)
                If lAttibuteDataMapping.IsDisplay And g_Configuration.LVCallHistory.Columns.IsChecked(oPropertyInfo.Name) And (oColI.Name = oPropertyInfo.Name) Then
                    oCH = New ExtendedColumnHeader
                    ' Header text is the translated display name; SetListViewItemValues later
                    ' finds the property for a column by comparing this same translated text, so
                    ' the two must stay in step.
                    oCH.Text = Translate(lAttibuteDataMapping.DisplayName)
                    oCH.DataType = lAttibuteDataMapping.Type
                    ' Every header starts 50 wide; AutoSizeListViewColumns then fits it to its
                    ' content or raises it to the 64 minimum.
                    oCH.Width = 50

                    With oCH
                        ' Alignment follows the column's data type: numbers and times to the
                        ' right; text, dates, GUIDs and Booleans to the left. Any other type shows
                        ' a message box naming it and falls back to left.
                        Select Case .DataType
                            Case DbType.String
                                .TextAlign = HorizontalAlignment.Left
                            Case DbType.Date
                                .TextAlign = HorizontalAlignment.Left
                            Case DbType.Time
                                .TextAlign = HorizontalAlignment.Right
                            Case DbType.Int16, DbType.Int32, DbType.Int64, DbType.UInt16, DbType.UInt32, DbType.UInt64
                                .TextAlign = HorizontalAlignment.Right
                            Case DbType.Currency, DbType.Decimal, DbType.Double, DbType.Single
                                .TextAlign = HorizontalAlignment.Right
                            Case DbType.Guid
                                .TextAlign = HorizontalAlignment.Left
                            Case DbType.Boolean
                                .TextAlign = HorizontalAlignment.Left
                            Case Else
                                MsgBox("Der Datentyp wurde noch nicht berücksichtigt. (" & .DataType.ToString & ")")
                                .TextAlign = HorizontalAlignment.Left
                        End Select
                    End With

                    oLV.Columns.Add(oCH)
                End If
            Next
        Next

        iCount = 0
        iTotal = m_CallList.Count
        For Each oItem In m_CallList
            iCount = iCount + 1
            ' Progress is reported only on every tenth row, so with 25 items the splash screen
            ' updates at 10 and 20.
            If iCount Mod 10 = 0 Then
                PrintStatus(CallHistoryManagerRes.ReadingCallHistoryItems & " (" & CStr(iCount) & "/" & CStr(iTotal) & ")", iCount, iTotal)
            End If
            AddHistoryItemToListView(oItem)
        Next

        Me.AutoSizeListViewColumns()

        oLV.EndUpdate()
        oLV = Nothing
    End Sub

    ''' <summary>
    ''' Sizes each column in two passes. First a column is fitted to its content as soon as any
    ''' row's cell text is longer than the header text; then every width is clamped between a
    ''' 64-pixel minimum and a maximum of half the ListView width, never below 320.
    ''' </summary>
    Private Sub AutoSizeListViewColumns()
        If m_ListView Is Nothing Then Exit Sub
        ' With no rows there is no content to measure, so widths stay as created.
        If m_ListView.Items.Count = 0 Then Exit Sub

        Dim i, j, MaxWidth, MinWidth As Integer
        Dim oLV As System.Windows.Forms.ListView

        oLV = m_ListView
        For i = 0 To oLV.Columns.Count - 1
            For j = 0 To oLV.Items.Count - 1
                Try
                    ' Comparing character counts is only a cheap trigger: one longer cell is
                    ' enough to call AutoResize for the whole column, after which the inner loop
                    ' stops for that column.
                    If oLV.Items.Item(j).SubItems.Item(i).Text.Length > oLV.Columns.Item(i).Text.Length Then
                        oLV.Columns.Item(i).AutoResize(ColumnHeaderAutoResizeStyle.ColumnContent)
                        Exit For
                    End If
                Catch ex As Exception
                    ' Do nothing. Could produce an exception if the Columns have the same count but around
                    ' when the Columns.Count-1 the Items.Count.0  after or before that value Exceptions happen.
                End Try
            Next
        Next

        ' DoEvents processes pending window messages before the widths are read and clamped.
        Application.DoEvents()

        ' Example: a ListView 500 pixels wide gives 250, which is raised to 320; one 1000 wide
        ' gives 500. Integer division drops an odd pixel.
        MaxWidth = m_ListView.Width \ 2
        MinWidth = 64 ' Enough space to show a fully expanded datetime

        If MaxWidth < 320 Then MaxWidth = 320

        For i = 0 To oLV.Columns.Count - 1
            If oLV.Columns.Item(i).Width > MaxWidth Then
                oLV.Columns.Item(i).Width = MaxWidth
            End If
            ' A narrow column is first fitted to its header; if even that is below 64, as with a
            ' 50-wide column whose header is short, it is set to 64.
            If oLV.Columns.Item(i).Width < MinWidth Then
                oLV.Columns.Item(i).AutoResize(ColumnHeaderAutoResizeStyle.HeaderSize)
                If oLV.Columns.Item(i).Width < MinWidth Then
                    oLV.Columns.Item(i).Width = MinWidth
                End If
            End If
        Next

        oLV = Nothing
    End Sub

    ''' <summary>
    ''' Creates a row for the call and appends it; returns Nothing when no ListView is set, and
    ''' AddHistoryItem passes that on to its caller.
    ''' </summary>
    Private Function AddHistoryItemToListView(ByVal oCallItem As CallHistoryItem) As System.Windows.Forms.ListViewItem
        Dim oLVItem As System.Windows.Forms.ListViewItem = Nothing

        If m_ListView Is Nothing = False Then
            oLVItem = New System.Windows.Forms.ListViewItem
            Me.SetListViewItemValues(oLVItem, oCallItem)
            m_ListView.Items.Add(oLVItem)
        End If

        Return oLVItem
    End Function

    ''' <summary>
    ''' Finds the row whose Tag holds the call's ID, set from the IsID property by
    ''' SetListViewItemValues, and rewrites all its cells; a call with no row is ignored.
    ''' </summary>
    Private Sub UpdateHistoryItemInListView(ByVal oCallItem As CallHistoryItem)
        Dim oLVItem As System.Windows.Forms.ListViewItem

        If m_ListView Is Nothing Then Exit Sub

        For Each oLVItem In m_ListView.Items
            If CType(oLVItem.Tag, System.Guid).CompareTo(oCallItem.CallID) = 0 Then
                Me.SetListViewItemValues(oLVItem, oCallItem)
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rewrites only the duration cell of a call's row with the time elapsed since its start.
    ''' TimeSpan.ToString gives, for example, 00:05:12.3456789; the last dot is at index 8, past 4,
    ''' so the fraction is cut to 00:05:12. For 1.02:03:04 with no fraction the last dot is the day
    ''' separator at index 1, so the text is kept whole.
    ''' </summary>
    Private Sub UpdateDurationInListViewItem(ByVal oCallItem As CallHistoryItem)
        Dim i As Integer
        Dim sDuration As String

        If m_ListView Is Nothing Then Exit Sub

        For i = 0 To m_ListView.Items.Count - 1
            If CType(m_ListView.Items(i).Tag, System.Guid).CompareTo(oCallItem.CallID) = 0 Then
                sDuration = Now.Subtract(oCallItem.CallStartDate).ToString
                If sDuration.LastIndexOf(".") > 4 Then
                    sDuration = sDuration.Substring(0, sDuration.LastIndexOf("."))
                End If

                ' The duration column is found by header text matching GlobalRes.dnDuration,
                ' ignoring case.
                Me.SetListViewItemValue(m_ListView.Items(i), GlobalRes.dnDuration, sDuration)
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Removes the call's row and first selects a neighbouring row. Here j is the row count: a row
    ''' before the last two hands the selection to the next row, the second-to-last hands it to the
    ''' last row, and the last row hands it to the one before it unless it is the only row. Any
    ''' exception becomes an error message.
    ''' </summary>
    Private Sub RemoveHistoryItemFromListView(ByVal CallID As System.Guid)
        Dim i As Integer
        Dim j As Integer
        Dim iIndexToRemove As Integer = -1

        If m_ListView Is Nothing Then Exit Sub

        Try
            j = m_ListView.Items.Count
            For i = 0 To j - 1
                If CType(m_ListView.Items(i).Tag, System.Guid).CompareTo(CallID) = 0 Then
                    iIndexToRemove = i
                    Exit For
                End If
            Next
            ' Example with j = 5: removing index 1 selects index 2, index 3 selects index 4, index
            ' 4 selects index 3; with j = 1, index 0 is removed and nothing is selected.
            If iIndexToRemove >= 0 Then
                Select Case iIndexToRemove
                    Case Is < j - 1 - 1
                        m_ListView.Items(iIndexToRemove + 1).Selected = True
                        m_ListView.Items.RemoveAt(iIndexToRemove)
                    Case Is = j - 1 - 1
                        m_ListView.Items(j - 1).Selected = True
                        m_ListView.Items.RemoveAt(iIndexToRemove)
                    Case Is = j - 1
                        If j > 1 Then
                            m_ListView.Items(j - 1 - 1).Selected = True
                            m_ListView.Items.RemoveAt(iIndexToRemove)
                        Else
                            m_ListView.Items.RemoveAt(iIndexToRemove)
                        End If
                    Case Else

                End Select
            End If
        Catch ex As Exception
            SetError(CallHistoryManagerRes.CantDeleteCallItemInTheHistoryListView)
        End Try
    End Sub

    ''' <summary>
    ''' Fills a row from a call by pairing every column with every property: a display-flagged
    ''' property whose translated display name equals the header text supplies that cell. The image
    ''' index, state image index and ID flags are applied on each column pass, so they take effect
    ''' only when at least one column exists; setting the Tag here is what lets the ID lookups find
    ''' the row.
    ''' </summary>
    Private Sub SetListViewItemValues(ByVal oLVItem As System.Windows.Forms.ListViewItem, ByVal oCallItem As CallHistoryItem)
        Dim lAttibuteDataMapping As AttributeDataMapping
        Dim oCH As ExtendedColumnHeader
        Dim oPropertyInfo As System.Reflection.PropertyInfo
        Dim sText As String

        For Each oCH In m_ListView.Columns
            For Each oPropertyInfo In oCallItem.GetType.GetProperties()
                lAttibuteDataMapping = GetAttributeDataMappingFromProperty(oPropertyInfo)
                If lAttibuteDataMapping.IsDisplay AndAlso oCH.Text = Translate(lAttibuteDataMapping.DisplayName) Then
                    Select Case lAttibuteDataMapping.Type
                        ' Money and floating-point values are shown with two decimals through
                        ' FormatNumber; time values lose their fraction by the same last-dot rule
                        ' as UpdateDurationInListViewItem, and everything else uses ToString.
                        Case DbType.Currency, DbType.Decimal, DbType.Double, DbType.Single
                            sText = FormatNumber(oPropertyInfo.GetValue(oCallItem, Nothing), 2)
                        Case DbType.Time
                            sText = oPropertyInfo.GetValue(oCallItem, Nothing).ToString
                            If sText.LastIndexOf(".") > 4 Then
                                sText = sText.Substring(0, sText.LastIndexOf("."))
                            End If
                        Case Else
                            sText = oPropertyInfo.GetValue(oCallItem, Nothing).ToString
                    End Select

                    ' Column 0 is the row's own Text; later columns are subitems, appended while
                    ' the row has fewer than Index + 1 entries and overwritten once they exist. A
                    ' new row holds only subitem 0, so column 1 appends subitem 1.
                    If oCH.Index = 0 Then
                        oLVItem.Text = sText
                    Else
                        If oLVItem.SubItems.Count < oCH.Index + 1 Then
                            oLVItem.SubItems.Add(sText)
                        Else
                            oLVItem.SubItems(oCH.Index).Text = sText
                        End If
                    End If
                End If
                ' A value that cannot convert to Integer leaves the image index unchanged, because
                ' the exception is discarded.
                If lAttibuteDataMapping.IsImageIndex Then
                    Try
                        oLVItem.ImageIndex = CType(oPropertyInfo.GetValue(oCallItem, Nothing), Integer)
                    Catch ex As Exception

                    End Try
                End If
                If lAttibuteDataMapping.IsStateIndex Then
                    Try
                        oLVItem.StateImageIndex = CType(oPropertyInfo.GetValue(oCallItem, Nothing), Integer)
                    Catch ex As Exception

                    End Try
                End If
                If lAttibuteDataMapping.IsID Then
                    oLVItem.Tag = oPropertyInfo.GetValue(oCallItem, Nothing)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Writes one cell chosen by header text, compared ignoring case, and only when the text
    ''' differs ignoring case, so a value that differs only in letter case leaves the old text. The
    ''' row must already have the subitem for that column, as SetListViewItemValues creates it.
    ''' </summary>
    Private Sub SetListViewItemValue(ByVal oLVItem As System.Windows.Forms.ListViewItem, ByVal ColumnDisplayName As String, ByVal sValue As String)
        Dim oCH As ExtendedColumnHeader

        For Each oCH In m_ListView.Columns
            If String.Compare(oCH.Text, ColumnDisplayName, True) = 0 Then
                If oCH.Index = 0 Then
                    If String.Compare(oLVItem.Text, sValue, True) <> 0 Then
                        oLVItem.Text = sValue
                    End If
                Else
                    If String.Compare(oLVItem.SubItems(oCH.Index).Text, sValue, True) <> 0 Then
                        oLVItem.SubItems(oCH.Index).Text = sValue
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' IndexOf returns a non-negative position when a call with this ID is held in memory; the
    ''' database is not consulted.
    ''' </summary>
    Public Function CallExists(ByVal CallID As System.Guid) As Boolean
        If m_CallList.IndexOf(CallID) >= 0 Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Removes a call from the list, then its row, then its table row; an empty list returns at
    ''' once without touching the ListView or the database.
    ''' </summary>
    Public Sub RemoveHistoryItem(ByVal CallID As System.Guid)
        Me.ClearError()

        If m_CallList Is Nothing Then Exit Sub
        If m_CallList.Count = 0 Then Exit Sub

        m_CallList.Remove(CallID)
        Me.RemoveHistoryItemFromListView(CallID)
        Me.RemoveHistoryItemFromDatabase(CallID)
    End Sub

    ''' <summary>
    ''' Deletes every call that started before the moment AgeInDays days ago. With AgeInDays = 30
    ''' the cutoff is exactly 30 times 24 hours back, so a call exactly at the cutoff is kept,
    ''' whereas Load's whole-day rule would drop it; a negative age moves the cutoff into the
    ''' future. The loop stops at the first database error and yields to the UI between deletions.
    ''' </summary>
    Public Sub RemoveOldHistoryItems(ByVal AgeInDays As Integer)
        Dim dMinDate As Date
        Dim CallID As System.Guid
        Dim i As Integer

        Me.ClearError()

        If m_CallList Is Nothing Then Exit Sub
        If m_CallList.Count = 0 Then Exit Sub

        dMinDate = Now.AddDays(-(AgeInDays))

        'to have no problems with for each while maybe removing elements in loop...
        For i = m_CallList.Count - 1 To 0 Step -1
            If m_CallList(i).CallStartDate < dMinDate Then
                CallID = m_CallList(i).CallID
                m_CallList.Remove(CallID)
                Me.RemoveHistoryItemFromListView(CallID)
                Me.RemoveHistoryItemFromDatabase(CallID)
                If Me.HasAnError Then
                    Exit Sub
                Else
                    Application.DoEvents()
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds a new call to the list, the ListView and the table, in that order, and returns its row,
    ''' or Nothing without a ListView. A Disconnected state on arrival is stored as Call_Attempted,
    ''' so this path never saves an item as Disconnected.
    ''' </summary>
    Public Function AddHistoryItem(ByVal oCallItem As CallHistoryItem) As System.Windows.Forms.ListViewItem
        Dim oLVItem As System.Windows.Forms.ListViewItem

        Me.ClearError()

        If oCallItem.CallState = CallHistoryItemStates.Disconnected Then
            oCallItem.CallState = CallHistoryItemStates.Call_Attempted
        End If

        m_CallList.Add(oCallItem)
        oLVItem = Me.AddHistoryItemToListView(oCallItem)
        Me.AddHistoryItemToDatabase(oCallItem)

        Return oLVItem
    End Function

    ''' <summary>
    ''' Looks up a call by ID in the in-memory list only.
    ''' </summary>
    Public Function GetItem(ByVal CallID As System.Guid) As CallHistoryItem
        Return m_CallList.Item(CallID)
    End Function

    ''' <summary>
    ''' Merges a state event for an existing call into the stored item. The stored state and the
    ''' event's state pick the transition, then string, Boolean and Int16 properties are copied from
    ''' the event where they differ; the row and the table are rewritten only when something changed
    ''' or bItemChanged was passed as True. An unknown ID is added as a new call instead.
    ''' </summary>
    Public Sub UpdateHistoryItem(ByVal oCallItem As CallHistoryItem, Optional ByVal bItemChanged As Boolean = False)
        Dim oOldCallItem As CallHistoryItem
        Dim oPropertyOld As System.Reflection.PropertyInfo
        Dim oPropertyNew As System.Reflection.PropertyInfo
        Dim lAttibuteDataMapping As AttributeDataMapping

        oOldCallItem = m_CallList.Item(oCallItem.CallID)
        If oOldCallItem Is Nothing Then
            Me.AddHistoryItem(oCallItem)
            Exit Sub
        End If

        If g_Configuration.Tapi.EnableLogging Then
            LogMessage("Info from Method UpdateHistoryItem, oOldCallItem.CallState='{0}' oCallItem.CallSate='{1}', oOldCallItem.CallNumber='{2}' CallItem.CallNumber='{3}'", oOldCallItem.CallState, oCallItem.CallState, oOldCallItem.CallNumber, oCallItem.CallNumber)
        End If

        ' A New call that connects becomes Connected and takes the event's time as its start, so
        ' the duration counts from the connect event; a New call that disconnects without
        ' connecting becomes Call_Ignored when incoming or Call_Attempted when outgoing, with the
        ' event's time as its end.
        Select Case oOldCallItem.CallState
            Case CallHistoryItemStates.NewIncoming
                Select Case oCallItem.CallState
                    Case CallHistoryItemStates.Connected
                        oOldCallItem.CallState = CallHistoryItemStates.Connected
                        oOldCallItem.CallStartDate = oCallItem.CallStartDate
                        bItemChanged = True
                    Case CallHistoryItemStates.Disconnected
                        oOldCallItem.CallState = CallHistoryItemStates.Disconnected
                        oOldCallItem.CallEndDate = oCallItem.CallStartDate
                        oOldCallItem.CallState = CallHistoryItemStates.Call_Ignored
                        bItemChanged = True
                    Case Else
                End Select
            Case CallHistoryItemStates.NewOutgoing
                Select Case oCallItem.CallState
                    Case CallHistoryItemStates.Connected
                        oOldCallItem.CallState = CallHistoryItemStates.Connected
                        oOldCallItem.CallStartDate = oCallItem.CallStartDate
                        bItemChanged = True
                    Case CallHistoryItemStates.Disconnected
                        oOldCallItem.CallState = CallHistoryItemStates.Disconnected
                        oOldCallItem.CallEndDate = oCallItem.CallStartDate
                        oOldCallItem.CallState = CallHistoryItemStates.Call_Attempted
                        bItemChanged = True
                    Case CallHistoryItemStates.NewOutgoing
                        'Some modems make a very strange Disconnected than a NewOutgoing state at the beginning of a dialing proccess.
                        'to avoid this problem if a the calling number is empty, than it is sure that this was such a case.
                        If oCallItem.CallNumber.Trim.Length = 0 Then Exit Sub
                        bItemChanged = True
                    Case Else
                End Select
            ' A connected call that disconnects takes its end time from the event and a final
            ' state from the event's own direction: Call_Received when incoming, Call_Completed
            ' when outgoing, and Disconnected left as is for any other direction.
            Case CallHistoryItemStates.Connected
                Select Case oCallItem.CallState
                    Case CallHistoryItemStates.Disconnected
                        oOldCallItem.CallState = CallHistoryItemStates.Disconnected
                        oOldCallItem.CallEndDate = oCallItem.CallStartDate
                        Select Case oCallItem.CallDirection
                            Case CallHistoryItemDirection.Incoming
                                oOldCallItem.CallState = CallHistoryItemStates.Call_Received
                            Case CallHistoryItemDirection.Outgoing
                                oOldCallItem.CallState = CallHistoryItemStates.Call_Completed
                            Case Else

                        End Select
                        ' The property copy below would overwrite the stored number with the
                        ' event's empty one, because string values are copied whenever they
                        ' differ; moving the stored number into the event first keeps it.
                        If oOldCallItem.HasCallNumber And Not oCallItem.HasCallNumber Then
                            LogMessage("UpdateHistoryItem: Transfered Callumber '{0}' in current CallItem.", oOldCallItem.CallNumber)
                            oCallItem.CallNumber = oOldCallItem.CallNumber
                        End If

                        bItemChanged = True
                    Case CallHistoryItemStates.OnHold
                        oOldCallItem.CallState = CallHistoryItemStates.OnHold
                        bItemChanged = True
                    Case Else
                        ' For nothing chatched cases, like old sync behaviour
                End Select
            ' OnHold can return to Connected or end the call by the same direction rule as
            ' Connected; neither path changes the start date.
            Case CallHistoryItemStates.OnHold
                Select Case oCallItem.CallState
                    Case CallHistoryItemStates.Connected
                        oOldCallItem.CallState = CallHistoryItemStates.Connected
                        bItemChanged = True
                    Case CallHistoryItemStates.Disconnected
                        oOldCallItem.CallState = CallHistoryItemStates.Disconnected
                        oOldCallItem.CallEndDate = oCallItem.CallStartDate
                        Select Case oCallItem.CallDirection
                            Case CallHistoryItemDirection.Incoming
                                oOldCallItem.CallState = CallHistoryItemStates.Call_Received
                            Case CallHistoryItemDirection.Outgoing
                                oOldCallItem.CallState = CallHistoryItemStates.Call_Completed
                            Case Else

                        End Select
                        bItemChanged = True
                    Case Else
                End Select
            ' Once a call has a final state, a New or Disconnected event with an empty number is
            ' dropped without any change; events with a number fall through to the property copy.
            Case CallHistoryItemStates.Call_Attempted
                ' Skip On NewOutgoing and Disconnected state, if they are empty.
                If oCallItem.CallState = CallHistoryItemStates.NewOutgoing And Not oCallItem.HasCallNumber Then Exit Sub
                If oCallItem.CallState = CallHistoryItemStates.Disconnected And Not oCallItem.HasCallNumber Then Exit Sub
            Case CallHistoryItemStates.Call_Ignored
                ' Skip On NewIncoming and Disconnected state, if they are empty.
                If oCallItem.CallState = CallHistoryItemStates.NewIncoming And Not oCallItem.HasCallNumber Then Exit Sub
                If oCallItem.CallState = CallHistoryItemStates.Disconnected And Not oCallItem.HasCallNumber Then Exit Sub
            Case CallHistoryItemStates.Call_Completed
                ' Skip On NewOutgoing and Disconnected state, if they are empty.
                If oCallItem.CallState = CallHistoryItemStates.NewOutgoing And Not oCallItem.HasCallNumber Then Exit Sub
                If oCallItem.CallState = CallHistoryItemStates.Disconnected And Not oCallItem.HasCallNumber Then Exit Sub
            ' Call_NoResult and any state not listed make no transition and go straight to the
            ' property copy.
            Case CallHistoryItemStates.Call_NoResult
            Case Else

        End Select

        ' Properties are copied by name from the event to the stored item, but only for DB-mapped
        ' String, Boolean and Int16 types; other types, such as dates and GUIDs, change only
        ' through the transitions above. Strings compare ignoring case, so a change of letter case
        ' alone is not copied.
        For Each oPropertyNew In oCallItem.GetType.GetProperties()
            lAttibuteDataMapping = GetAttributeDataMappingFromProperty(oPropertyNew)
            If lAttibuteDataMapping.IsDB Then
                oPropertyOld = oOldCallItem.GetType.GetProperty(oPropertyNew.Name)
                Select Case lAttibuteDataMapping.Type
                    Case Data.DbType.String
                        If oPropertyOld Is Nothing Then
                            Continue For
                        End If
                        If UpdateCompare(oPropertyOld.GetValue(oOldCallItem, Nothing).ToString, oPropertyNew.GetValue(oCallItem, Nothing).ToString) Then
                            oPropertyOld.SetValue(oOldCallItem, oPropertyNew.GetValue(oCallItem, Nothing).ToString, Nothing)
                            bItemChanged = True
                        End If
                    Case Data.DbType.Boolean
                        If CBool(oPropertyOld.GetValue(oOldCallItem, Nothing)) <> CBool(oPropertyNew.GetValue(oCallItem, Nothing)) Then
                            oPropertyOld.SetValue(oOldCallItem, oPropertyNew.GetValue(oCallItem, Nothing), Nothing)
                            bItemChanged = True
                        End If
                    Case Data.DbType.Int16
                        ' CallState is excluded, so the event's raw state never overwrites the
                        ' state chosen by the transitions above.
                        If oPropertyOld.Name = "CallState" Then
                            ' Just To Remember the code for further cases
                        Else
                            If CShort(oPropertyOld.GetValue(oOldCallItem, Nothing)) <> CShort(oPropertyNew.GetValue(oCallItem, Nothing)) Then
                                oPropertyOld.SetValue(oOldCallItem, oPropertyNew.GetValue(oCallItem, Nothing), Nothing)
                                bItemChanged = True
                            End If
                        End If

                End Select
            End If
        Next

        ' The ListView row is refreshed before the table row; both use the stored item, which now
        ' holds the merged values.
        If bItemChanged = True Then
            Me.UpdateHistoryItemInListView(oOldCallItem)
            Me.UpdateHistoryItemInDatabase(oOldCallItem)
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the two strings differ ignoring case: "abc" against "ABC" gives False, so
    ''' no update.
    ''' </summary>
    Private Function UpdateCompare(ByVal OldValue As String, ByVal NewValue As String) As Boolean
        If String.Compare(OldValue, NewValue, True) = 0 Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Closes the shared connection only when it is open and drops the reference either way, so
    ''' IsConnected reports False afterwards.
    ''' </summary>
    Public Sub Disconnect()
        If (m_Connection Is Nothing) = False AndAlso m_Connection.State = ConnectionState.Open Then
            m_Connection.Close()
        End If
        m_Connection = Nothing
    End Sub

    ''' <summary>
    ''' Clears the error state, closes any open connection and opens a new one, so after the call
    ''' the error state reflects only this open attempt. A reader obtained earlier from GetSQLQuery
    ''' belonged to the closed connection and can no longer be read.
    ''' </summary>
    Public Sub Connect()
        Me.ClearError()

        Me.Disconnect()
        Try
            m_Connection = New System.Data.OleDb.OleDbConnection
            m_Connection.ConnectionString = m_sConnectionString
            m_Connection.Open()
        Catch ex As Exception
            SetError(String.Format(CallHistoryManagerRes.CantCreateDatabaseConnection, m_sDatabasePath) & vbCrLf & ex.Message)
        End Try
    End Sub

    Public ReadOnly Property IsConnected() As Boolean
        Get
            If (m_Connection Is Nothing) = False AndAlso m_Connection.State = ConnectionState.Open Then
                Return True
            End If
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Runs a query on the shared connection and returns an open reader, or Nothing with the error
    ''' set when there is no connection or execution fails. The caller must finish reading before
    ''' anything calls Connect or Disconnect, since both close the connection the reader depends on.
    ''' </summary>
    Public Function GetSQLQuery(ByVal SQLString As String) As System.Data.OleDb.OleDbDataReader
        Dim r As System.Data.OleDb.OleDbDataReader
        Dim c As System.Data.OleDb.OleDbCommand

        ClearError()

        If IsConnected() = False Then
            SetError(CallHistoryManagerRes.NoDatabaseConnection)
            Return Nothing
        End If

        Try
            c = New System.Data.OleDb.OleDbCommand(SQLString, m_Connection)
            c.CommandType = System.Data.CommandType.Text
            r = c.ExecuteReader()
        Catch ex As Exception
            SetError(String.Format(CallHistoryManagerRes.CantExecuteSQLQueryOnDatabase, SQLString, m_sDatabasePath) & vbCrLf & ex.Message)
            r = Nothing
        End Try

        c = Nothing

        Return r
    End Function

    ''' <summary>
    ''' Runs a non-query on the shared connection and returns the affected row count; -1 means no
    ''' connection or an exception, with the error recorded. Callers treat -1 and the error state
    ''' alike as failure.
    ''' </summary>
    Public Function ExcuteSQLCommand(ByVal SQLString As String) As Integer
        Dim c As System.Data.OleDb.OleDbCommand
        Dim i As Integer

        Me.ClearError()

        i = -1
        If IsConnected() = False Then
            SetError(CallHistoryManagerRes.NoDatabaseConnection)
            Return i
        End If

        Try
            c = New System.Data.OleDb.OleDbCommand(SQLString, m_Connection)
            c.CommandType = System.Data.CommandType.Text
            i = c.ExecuteNonQuery()
        Catch ex As Exception
            SetError(String.Format(CallHistoryManagerRes.CantExecuteSQLQueryOnDatabase, SQLString, m_sDatabasePath) & vbCrLf & ex.Message)
        End Try
        c = Nothing

        Return i
    End Function

    ''' <summary>
    ''' Refreshes the duration cell of every Connected or OnHold call, skipping calls in any other
    ''' state.
    ''' </summary>
    Public Sub UpdateDurationsInListview()
        Dim i As Integer

        For i = 0 To m_CallList.Count - 1
            If m_CallList(i).CallState = CallHistoryItemStates.Connected Or m_CallList(i).CallState = CallHistoryItemStates.OnHold Then
                ' TimeSpan.TotalHours is the full duration in hours, so only calls shorter
                ' than 8 hours in total are updated.
                If Now.Subtract(m_CallList(i).CallStartDate).TotalHours < 8 Then
                    Me.UpdateDurationInListViewItem(m_CallList(i))
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Splits the semicolon-separated resource into names, dropping empty entries so "A;;B" gives
    ''' two names, and reports whether CallArea equals one of them ignoring case.
    ''' </summary>
    Public Function IsMobileProviderName(ByVal CallArea As String) As Boolean
        Dim sNames() As String
        Dim i As Integer

        sNames = CallHistoryManagerRes.MobilProviderNames.Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
        For i = 0 To sNames.Length - 1
            If String.Compare(CallArea, sNames(i), True) = 0 Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Creates the database file through an ADOX catalog, appends the call table built from
    ''' CallHistoryItem's mapping and one lookup table per enum, releases the COM objects, then
    ''' fills the lookup tables over separate ADODB connections. A failure before the filling
    ''' records an error and returns False through the R label; failures while filling are recorded
    ''' by FillEnumTable, and the result is still True.
    ''' </summary>
    Private Function CreateDatabase() As Boolean
        Dim bReturn As Boolean
        Dim oCatalog As ADOX.Catalog
        Dim oNewTable As ADOX.Table
        ' These enum locals hold only their default values; they are passed for their types, which
        ' name the lookup tables and supply the rows.
        Dim oDirection As CallHistoryItemDirection
        Dim oCallState As CallHistoryItemStates
        Dim oCallType As CallHistoryItemTypes

        bReturn = False
        Me.LogMessage("CreateDatabase")

        Try
            oCatalog = New ADOX.CatalogClass
        Catch ex As Exception
            SetError(CallHistoryManagerRes.CantCreateCatalogObject & vbCrLf & ex.Message)
            GoTo R
        End Try

        Try
            oCatalog.Create(m_sConnectionString)
        Catch ex As Exception
            SetError(String.Format(CallHistoryManagerRes.CantCreateDatabase, m_sDatabasePath) & vbCrLf & ex.Message)
            GoTo R
        End Try

        ' The main table's columns and primary key come from the IsDB and IsID flags on
        ' CallHistoryItem's properties; the name is set here because GetADOTableFromObject leaves
        ' it unset.
        oNewTable = Me.GetADOTableFromObject(New CallHistoryItem)
        oNewTable.Name = m_sTableCall
        Try
            oCatalog.Tables.Append(oNewTable)
        Catch ex As Exception
            SetError(String.Format(CallHistoryManagerRes.CantAppendTableToDatabase, oNewTable.Name, m_sDatabasePath) & vbCrLf & ex.Message)
            GoTo R
        End Try

        oNewTable = Me.GetADOTableFromEnum(oCallType)
        Try
            oCatalog.Tables.Append(oNewTable)
        Catch ex As Exception
            SetError(String.Format(CallHistoryManagerRes.CantCreateDatabase, oNewTable.Name, m_sDatabasePath) & vbCrLf & ex.Message)
            GoTo R
        End Try

        oNewTable = Me.GetADOTableFromEnum(oDirection)
        Try
            oCatalog.Tables.Append(oNewTable)
        Catch ex As Exception
            SetError(String.Format(CallHistoryManagerRes.CantCreateDatabase, oNewTable.Name, m_sDatabasePath) & vbCrLf & ex.Message)
            GoTo R
        End Try

        oNewTable = Me.GetADOTableFromEnum(oCallState)
        Try
            oCatalog.Tables.Append(oNewTable)
        Catch ex As Exception
            SetError(String.Format(CallHistoryManagerRes.CantCreateDatabase, oNewTable.Name, m_sDatabasePath) & vbCrLf & ex.Message)
            GoTo R
        End Try

        System.Runtime.InteropServices.Marshal.ReleaseComObject(oNewTable)
        System.Runtime.InteropServices.Marshal.ReleaseComObject(oCatalog)
        oNewTable = Nothing
        oCatalog = Nothing

        ' Filling runs after the catalog is released, each call opening its own ADODB connection
        ' to the new file.
        Me.FillEnumTable(oCallType)
        Me.FillEnumTable(oDirection)
        Me.FillEnumTable(oCallState)

        bReturn = True
R:
        Return bReturn
    End Function

    ''' <summary>
    ''' Inserts one row per member of the enum's type into its lookup table: the numeric value into
    ''' the ID column and the member name into Description, in the column order GetADOTableFromEnum
    ''' defines. The cast to Integer() requires an Integer-based enum. Enum.GetValues and
    ''' Enum.GetNames return members in the same order, so index x pairs each value with its name.
    ''' </summary>
    Private Sub FillEnumTable(ByVal oEnum As System.Enum)
        Dim oConn As ADODB.Connection
        Dim oCom As ADODB.Command
        Dim lvalues() As Integer
        Dim lnames() As String
        Dim x As Integer
        Dim sSQL As String
        Dim sTable As String

        Try
            oConn = New ADODB.Connection
            oConn.ConnectionString = m_sConnectionString
            oConn.Open()
        Catch ex As Exception
            SetError(String.Format(CallHistoryManagerRes.CantCreateDatabaseConnection, m_sDatabasePath) & vbCrLf & ex.Message)
            Exit Sub
        End Try

        ' Same naming rule as GetADOTableFromEnum and CheckDatabase: a type named Ns.Kind gives
        ' TBL_Ns_Kind.
        sTable = "TBL_" & oEnum.GetType.FullName.Replace(".", "_")
        lvalues = CType(System.Enum.GetValues(oEnum.GetType), Integer())
        lnames = System.Enum.GetNames(oEnum.GetType)

        oCom = New ADODB.Command
        oCom.ActiveConnection = oConn
        oCom.CommandType = ADODB.CommandTypeEnum.adCmdText

        For x = 0 To lvalues.Length - 1
            ' A member Foo with value 2 becomes INSERT INTO the lookup table VALUES (2 , 'Foo'),
            ' the values matched to columns by position.
            sSQL = "INSERT INTO " & sTable & " VALUES (" & lvalues(x).ToString & " , '" & lnames(x) & "')"
            oCom.CommandText = sSQL
            Try
                oCom.Execute()
            Catch ex As Exception
                SetError(String.Format(CallHistoryManagerRes.CantInsertDataIntoTable, sTable) & vbCrLf & ex.Message)
                Exit Sub
            End Try
        Next
        oConn.Close()
        System.Runtime.InteropServices.Marshal.ReleaseComObject(oCom)
        System.Runtime.InteropServices.Marshal.ReleaseComObject(oConn)
    End Sub

    ''' <summary>
    ''' Verifies an existing file by opening it through ADODB, attaching an ADOX catalog, and
    ''' checking that the call table and the three lookup tables exist and that the call table has
    ''' every mapped column with the expected ADO type. A failed step returns False with an error
    ''' set; the lookup tables' contents are not checked.
    ''' </summary>
    Private Function CheckDatabase() As Boolean
        Dim bReturn As Boolean
        Dim oCatalog As ADOX.Catalog
        Dim oConnection As ADODB.Connection
        Dim oDirection As CallHistoryItemDirection
        Dim oCallState As CallHistoryItemStates
        Dim oCallType As CallHistoryItemTypes

        bReturn = False
        Me.LogMessage("CheckDatabase")

        Try
            oCatalog = New ADOX.CatalogClass
        Catch ex As Exception
            SetError(CallHistoryManagerRes.CantCreateCatalogObject & vbCrLf & ex.Message)
            GoTo R
        End Try

        Try
            oConnection = New ADODB.Connection
            oConnection.ConnectionString = m_sConnectionString
            oConnection.Open()
        Catch ex As Exception
            SetError(String.Format(CallHistoryManagerRes.CantCreateDatabaseConnection, m_sDatabasePath) & vbCrLf & ex.Message)
            GoTo R
        End Try

        Try
            oCatalog.ActiveConnection = oConnection
        Catch ex As Exception
            SetError(String.Format(CallHistoryManagerRes.CantCreateDatabaseConnection, m_sDatabasePath) & vbCrLf & ex.Message)
            GoTo R
        End Try

        ' And, unlike AndAlso, evaluates all four checks, so every missing table reaches SetError,
        ' not only the first.
        bReturn = Me.TableExists(m_sTableCall, oCatalog.Tables) And _
                  Me.TableExists("TBL_" & oCallType.GetType.FullName.Replace(".", "_"), oCatalog.Tables) And _
                  Me.TableExists("TBL_" & oDirection.GetType.FullName.Replace(".", "_"), oCatalog.Tables) And _
                  Me.TableExists("TBL_" & oCallState.GetType.FullName.Replace(".", "_"), oCatalog.Tables)

        ' When the call table itself is missing, GetTableFromTables returns Nothing and
        ' CompareTableWithObject returns False at once.
        bReturn = bReturn And Me.CompareTableWithObject(Me.GetTableFromTables(m_sTableCall, oCatalog.Tables), New CallHistoryItem)

        oConnection.Close()
        System.Runtime.InteropServices.Marshal.ReleaseComObject(oCatalog)
        System.Runtime.InteropServices.Marshal.ReleaseComObject(oConnection)

        oConnection = Nothing
        oCatalog = Nothing
R:
        Return bReturn
    End Function

    ''' <summary>
    ''' Compares names ignoring case through ToLower, and records a not-found error naming the table
    ''' and the file before returning False.
    ''' </summary>
    Private Function TableExists(ByVal TableName As String, ByVal oTables As ADOX.Tables) As Boolean
        Dim i As Integer
        For i = 0 To oTables.Count - 1
            If CType(oTables.Item(i), ADOX.Table).Name.ToLower = TableName.ToLower Then Return True
        Next
        SetError(String.Format(CallHistoryManagerRes.CantFindTable, TableName, m_sDatabasePath))
        Return False
    End Function

    Private Function GetTableFromTables(ByVal TableName As String, ByVal oTables As ADOX.Tables) As ADOX.Table
        Dim i As Integer
        For i = 0 To oTables.Count - 1
            If CType(oTables.Item(i), ADOX.Table).Name.ToLower = TableName.ToLower Then Return CType(oTables.Item(i), ADOX.Table)
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Each DB-mapped property of oObject needs a column with the same name, ignoring case, whose
    ''' ADO type equals GetADODataType of its mapped type; the first property without one records an
    ''' error and returns False. Extra columns in the table are allowed.
    ''' </summary>
    Private Function CompareTableWithObject(ByVal oTable As ADOX.Table, ByVal oObject As Object) As Boolean
        Dim bReturn As Boolean
        Dim oColumn As ADOX.Column
        Dim oProperty As System.Reflection.PropertyInfo
        Dim lAttibuteDataMapping As AttributeDataMapping

        If oTable Is Nothing Then Return False

        For Each oProperty In oObject.GetType.GetProperties
            lAttibuteDataMapping = GetAttributeDataMappingFromProperty(oProperty)
            If lAttibuteDataMapping.IsDB Then
                bReturn = False
                For Each oColumn In oTable.Columns
                    If oColumn.Name.ToLower = oProperty.Name.ToLower Then
                        If oColumn.Type = GetADODataType(lAttibuteDataMapping.Type) Then
                            bReturn = True
                            Exit For
                        End If
                    End If
                Next
                If bReturn = False Then
                    SetError(String.Format(CallHistoryManagerRes.CantFindFieldAndTypeInTable, oTable.Name, oProperty.Name, GetADODataType(lAttibuteDataMapping.Type).ToString))
                    Return False
                End If
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Compacts the file with the JRO engine into a copy named New_ plus the file name in the same
    ''' folder, then deletes the original and moves the copy onto its path; for History.mdb the
    ''' temporary copy is New_History.mdb. Returns True only after the move succeeds; a missing
    ''' source returns False without setting an error.
    ''' </summary>
    Public Function CompactDatabase() As Boolean
        Dim bReturn As Boolean
        Dim oJet As JRO.JetEngine
        Dim sName As String
        Dim sDestinationPath As String
        Dim sSourcePath As String
        Dim sConnectionString As String

        bReturn = False
        Me.LogMessage("CompactDatabase")

        sSourcePath = m_sDatabasePath
        sDestinationPath = m_sDatabaseFolder & "\" & "New_" & m_sDatabaseName

        If System.IO.File.Exists(sSourcePath) = False Then GoTo R
        ' An existing file at the target path is deleted first, because the compaction writes a
        ' new file there.
        If System.IO.File.Exists(sDestinationPath) = True Then
            Try
                System.IO.File.Delete(sDestinationPath)
            Catch ex As Exception
                SetError(String.Format(CallHistoryManagerRes.CantDeleteFile, sDestinationPath) & vbCrLf & ex.Message)
                GoTo R
            End Try
        End If

        sName = String.Format(cMaskConnectionString, sSourcePath)
        sConnectionString = String.Format(cMaskConnectionString, sDestinationPath)

        Try
            oJet = New JRO.JetEngine
        Catch ex As Exception
            SetError(CallHistoryManagerRes.CantCreateJetEngineObject & vbCrLf & ex.Message)
            GoTo R
        End Try

        Try
            oJet.CompactDatabase(sName, sConnectionString)
        Catch ex As Exception
            SetError(String.Format(CallHistoryManagerRes.CantCompactDatabase, sSourcePath) & vbCrLf & ex.Message)
            GoTo R
        End Try

        Try
        Catch ex As Exception
            SetError(String.Format(CallHistoryManagerRes.CantCreateDatabaseConnection, m_sDatabasePath) & vbCrLf & ex.Message)
            GoTo R
        End Try

        ' The original is deleted before the move, so if the move then fails, the compacted data
        ' exists only under the New_ name.
        If System.IO.File.Exists(sDestinationPath) Then
            Try
                System.IO.File.Delete(sSourcePath)
            Catch ex As Exception
                SetError(String.Format(CallHistoryManagerRes.CantDeleteFile, sSourcePath) & vbCrLf & ex.Message)
                GoTo R
            End Try

            Try
                System.IO.File.Move(sDestinationPath, sSourcePath)
            Catch ex As Exception
                SetError(String.Format(CallHistoryManagerRes.CantDeleteFile, sSourcePath) & vbCrLf & ex.Message)
                GoTo R
            End Try

            bReturn = True
        End If

        System.Runtime.InteropServices.Marshal.ReleaseComObject(oJet)
        oJet = Nothing

R:
        Return bReturn
    End Function

    ''' <summary>
    ''' Builds an unnamed ADOX table from the properties of DummyObject: one column per IsDB
    ''' property with the ADO type from GetADODataType, a defined size when Size is 0 or more, and a
    ''' primary key named PK_ plus the property name for each IsID property.
    ''' </summary>
    Private Function GetADOTableFromObject(ByVal DummyObject As Object) As ADOX.Table
        Dim oTable As ADOX.Table
        Dim oColumn As ADOX.Column
        Dim oProperty As System.Reflection.PropertyInfo
        Dim lAttibuteDataMapping As AttributeDataMapping

        oTable = New ADOX.Table

        For Each oProperty In DummyObject.GetType.GetProperties
            lAttibuteDataMapping = GetAttributeDataMappingFromProperty(oProperty)
            With lAttibuteDataMapping
                If .IsDB Then
                    oColumn = New ADOX.Column
                    oColumn.Name = oProperty.Name
                    oColumn.Type = GetADODataType(.Type)
                    If .Size > -1 Then
                        oColumn.DefinedSize = .Size
                    End If
                    ' ID and Boolean columns are left non-nullable; all other columns accept NULL,
                    ' which GetSQLStringValueFromProperty writes for blank strings and the zero
                    ' date.
                    If .IsID = False And .Type <> DbType.Boolean Then
                        oColumn.Attributes = ADOX.ColumnAttributesEnum.adColNullable
                    End If
                    oTable.Columns.Append(oColumn)
                    If .IsID Then
                        oTable.Keys.Append("PK_" & oProperty.Name, ADOX.KeyTypeEnum.adKeyPrimary, oProperty.Name)
                    End If
                End If
            End With
        Next
        Return oTable
    End Function

    ''' <summary>
    ''' Builds a two-column lookup table for an enum type: an integer ID column named after the
    ''' type, with dots replaced by underscores, plus ID, and a 50-character Description, keyed on
    ''' the ID. Member names longer than 50 characters do not fit Description.
    ''' </summary>
    Private Function GetADOTableFromEnum(ByVal oEnum As System.Enum) As ADOX.Table
        Dim oTable As ADOX.Table
        Dim oColumn As ADOX.Column
        Dim sEnum As String

        sEnum = oEnum.GetType.FullName.Replace(".", "_")

        oTable = New ADOX.Table
        oTable.Name = "TBL_" & sEnum

        'Add ID
        oColumn = New ADOX.Column
        oColumn.Name = sEnum & "ID"
        oColumn.Type = ADOX.DataTypeEnum.adInteger
        oTable.Columns.Append(oColumn)

        'Add Description
        oColumn = New ADOX.Column
        oColumn.Name = "Description"
        oColumn.Type = ADOX.DataTypeEnum.adVarWChar
        oColumn.DefinedSize = 50
        oTable.Columns.Append(oColumn)

        'Add Keys
        oTable.Keys.Append("PK_" & sEnum, ADOX.KeyTypeEnum.adKeyPrimary, sEnum & "ID")

        Return oTable
    End Function

    ''' <summary>
    ''' Maps a DbType to the ADOX column type used both when creating columns and when checking
    ''' them, so the two agree; Int16 becomes adInteger and Int32 becomes adBigInt. Unlisted types
    ''' show a message box and fall back to adVarWChar.
    ''' </summary>
    Private Function GetADODataType(ByVal Type As DbType) As ADOX.DataTypeEnum
        Dim oReturn As ADOX.DataTypeEnum

        Select Case Type
            Case DbType.Boolean
                oReturn = ADOX.DataTypeEnum.adBoolean
            Case DbType.Byte
                oReturn = ADOX.DataTypeEnum.adSmallInt
            Case DbType.Int16
                oReturn = ADOX.DataTypeEnum.adInteger
            Case DbType.Int32
                oReturn = ADOX.DataTypeEnum.adBigInt
            Case DbType.UInt16
                oReturn = ADOX.DataTypeEnum.adUnsignedInt
            Case DbType.UInt32
                oReturn = ADOX.DataTypeEnum.adUnsignedBigInt
            Case DbType.Single
                oReturn = ADOX.DataTypeEnum.adSingle
            Case DbType.Double
                oReturn = ADOX.DataTypeEnum.adDouble
            Case DbType.Currency
                oReturn = ADOX.DataTypeEnum.adCurrency
            Case DbType.Date, DbType.DateTime
                oReturn = ADOX.DataTypeEnum.adDate
            Case DbType.Guid
                oReturn = ADOX.DataTypeEnum.adGUID
            Case DbType.AnsiStringFixedLength
                oReturn = ADOX.DataTypeEnum.adChar
            Case DbType.AnsiString
                oReturn = ADOX.DataTypeEnum.adVarChar
            Case DbType.StringFixedLength
                oReturn = ADOX.DataTypeEnum.adWChar
            Case DbType.String
                oReturn = ADOX.DataTypeEnum.adVarWChar
            Case Else
                MsgBox("Unknown ADO.NET Type '" & Type.ToString & "' to translate in ADO-DataType.")
                oReturn = ADOX.DataTypeEnum.adVarWChar
        End Select
        Return oReturn
    End Function

    ''' <summary>
    ''' Builds an INSERT with one field and one value per IsDB property, in property order, then
    ''' runs it on a fresh connection, which is closed after a successful run. For two properties
    ''' CallID and CallNumber this gives Insert Into with (CallID, CallNumber) and Values with the
    ''' braced quoted GUID and the quoted number.
    ''' </summary>
    Private Sub AddHistoryItemToDatabase(ByVal oCallItem As CallHistoryItem)
        Dim lAttibuteDataMapping As AttributeDataMapping
        Dim oPropertyInfo As System.Reflection.PropertyInfo
        Dim sFields As String = ""
        Dim sInsert As String
        Dim sValue As String = ""
        Dim oResult As Integer

        For Each oPropertyInfo In oCallItem.GetType.GetProperties()
            lAttibuteDataMapping = GetAttributeDataMappingFromProperty(oPropertyInfo)
            If lAttibuteDataMapping.IsDB Then
                If sFields.Length > 0 Then sFields = sFields & ", "
                sFields = sFields & oPropertyInfo.Name

                If sValue.Length > 0 Then sValue = sValue & ", "
                sValue = sValue & GetSQLStringValueFromProperty(oCallItem, oPropertyInfo)
            End If
        Next

        sInsert = String.Format(cMaskSQLInsert, m_sTableCall, sFields, sValue)

        Me.Connect()
        If Me.IsConnected = False Then
            SetError(CallHistoryManagerRes.CantSaveCallInHistoryDatabase)
            Exit Sub
        End If

        oResult = Me.ExcuteSQLCommand(sInsert)
        If oResult = -1 Or Me.HasAnError Then
            SetError(CallHistoryManagerRes.CantSaveCallInHistoryDatabase)
            Exit Sub
        End If

        Me.Disconnect()
    End Sub

    ''' <summary>
    ''' Builds an UPDATE that sets every non-ID DB property and uses the IsID property as the Where
    ''' criterion, so the row is found by its key, for example Set CallNumber = '123', CallState = 4
    ''' Where CallID = '{...}'.
    ''' </summary>
    Private Sub UpdateHistoryItemInDatabase(ByVal oCallItem As CallHistoryItem)
        Dim oResult As Integer
        Dim lAttibuteDataMapping As AttributeDataMapping
        Dim oPropertyInfo As System.Reflection.PropertyInfo
        Dim sFields As String = ""
        Dim sCriteria As String = ""
        Dim sSQL As String

        For Each oPropertyInfo In oCallItem.GetType.GetProperties()
            lAttibuteDataMapping = GetAttributeDataMappingFromProperty(oPropertyInfo)
            If lAttibuteDataMapping.IsDB Then
                If lAttibuteDataMapping.IsID Then
                    sCriteria = String.Format("{0} = {1}", oPropertyInfo.Name, GetSQLStringValueFromProperty(oCallItem, oPropertyInfo))
                Else
                    If sFields.Length > 0 Then sFields = sFields & ", "
                    sFields = sFields & String.Format("{0} = {1}", oPropertyInfo.Name, GetSQLStringValueFromProperty(oCallItem, oPropertyInfo))
                End If
            End If
        Next

        sSQL = String.Format(cMaskSQLUpdate, m_sTableCall, sFields, sCriteria)

        Me.Connect()
        If Me.IsConnected = False Then
            SetError(CallHistoryManagerRes.CantUpdateCallInHistoryDatabase)
            Exit Sub
        End If

        oResult = Me.ExcuteSQLCommand(sSQL)
        If oResult = -1 Or Me.HasAnError() Then
            SetError(CallHistoryManagerRes.CantUpdateCallInHistoryDatabase)
            Exit Sub
        End If

        Me.Disconnect()
    End Sub

    ''' <summary>
    ''' Deletes by the fixed CallID column; the doubled braces in the format produce literal braces,
    ''' so the criterion reads CallID = '{guid}', the way GetSQLStringValueFromProperty writes
    ''' GUIDs.
    ''' </summary>
    Private Sub RemoveHistoryItemFromDatabase(ByVal CallID As System.Guid)
        Dim oResult As Integer
        Dim sCriteria As String
        Dim sSQL As String

        sCriteria = String.Format("{0} = '{{{1}}}'", "CallID", CallID.ToString)
        sSQL = String.Format(cMaskSQLDelete, m_sTableCall, sCriteria)

        Me.Connect()
        If Me.IsConnected = False Then
            SetError(CallHistoryManagerRes.CantDeleteCallItemInTheHistoryDatabase)
            Exit Sub
        End If

        oResult = Me.ExcuteSQLCommand(sSQL)
        If oResult = -1 Or Me.HasAnError() Then
            SetError(CallHistoryManagerRes.CantDeleteCallItemInTheHistoryDatabase)
            Exit Sub
        End If

        Me.Disconnect()
    End Sub

    ''' <summary>
    ''' Returns the property's first AttributeDataMapping, or a new default instance when it has
    ''' none, so callers can read the flags without checking for Nothing.
    ''' </summary>
    Private Function GetAttributeDataMappingFromProperty(ByVal oProperty As System.Reflection.PropertyInfo) As AttributeDataMapping
        Dim lAttributes() As Object
        lAttributes = oProperty.GetCustomAttributes(GetType(AttributeDataMapping), False)
        If lAttributes.Length > 0 Then Return CType(lAttributes.GetValue(0), AttributeDataMapping)
        Return New AttributeDataMapping
    End Function

    ''' <summary>
    ''' Turns a property value into a Jet SQL literal by its mapped type. Blank strings and the zero
    ''' date become NULL; strings are quoted with each single quote doubled, so it's becomes
    ''' 'it''s'; GUIDs are quoted inside braces; dates are written as #yyyy-MM-dd HH:mm:ss#; integer
    ''' types, enums included, go through CInt; Booleans give True or False.
    ''' </summary>
    Private Function GetSQLStringValueFromProperty(ByVal oCallItem As CallHistoryItem, ByVal oProperty As System.Reflection.PropertyInfo) As String
        Dim sReturn As String
        Dim lAttibuteDataMapping As AttributeDataMapping
        Dim dDate As Date

        lAttibuteDataMapping = GetAttributeDataMappingFromProperty(oProperty)

        sReturn = "NULL"
        Select Case lAttibuteDataMapping.Type
            Case Data.DbType.String
                sReturn = oProperty.GetValue(oCallItem, Nothing).ToString
                If sReturn.Trim.Length = 0 Then
                    sReturn = "NULL"
                Else
                    sReturn = String.Format("'{0}'", sReturn.Replace("'", "''"))
                End If
            Case Data.DbType.Guid
                sReturn = oProperty.GetValue(oCallItem, Nothing).ToString
                If sReturn.Trim.Length = 0 Then
                    sReturn = "NULL"
                Else
                    sReturn = String.Format("'{{{0}}}'", sReturn)
                End If
            Case Data.DbType.Date
                dDate = CDate(oProperty.GetValue(oCallItem, Nothing))
                If dDate.CompareTo(g_dZeroDate) = 0 Then
                    sReturn = "NULL"
                Else
                    sReturn = dDate.ToString("yyyy-MM-dd HH:mm:ss")
                    sReturn = String.Format("#{0}#", sReturn)
                End If
            Case Data.DbType.Int16, Data.DbType.Int32, Data.DbType.Int64, _
                        Data.DbType.UInt16, Data.DbType.UInt32, Data.DbType.UInt64
                sReturn = CInt(oProperty.GetValue(oCallItem, Nothing)).ToString
            Case Data.DbType.Boolean
                sReturn = CBool(oProperty.GetValue(oCallItem, Nothing)).ToString
            ' Unlisted types show a message box naming the type and pass the value's text through
            ' unquoted.
            Case Else
                MsgBox("Datentyp noch nicht berücksichtigt. GetSQLTextValueFromProperty Type=" & lAttibuteDataMapping.Type.ToString)
                sReturn = oProperty.GetValue(oCallItem, Nothing).ToString
        End Select
        Return sReturn
    End Function

End Class
