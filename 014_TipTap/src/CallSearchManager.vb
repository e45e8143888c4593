''' <summary>
''' Keeps an in-memory cache of call-history search rows and shows filtered subsets of them in a
''' WinForms ListView. Reset builds the single DataTable from the search-mapped properties of
''' CallHistoryItem and must run before anything else touches the table. FillWithDataReader loads
''' rows, either directly or through the ACT import paths, and rewrites each phone number into area
''' code plus local code. The Select helpers build DataTable filter strings and record a filter
''' description. The Show methods clear the bound ListView and fill it through AddDataRowToListView,
''' which matches list columns to table columns by caption.
''' </summary>
Public Class CallSearchManager : Inherits BaseErrorMessage
    ''' <summary>
    ''' In this DataSet the search items are cached
    ''' </summary>
    Private m_dsSearch As New DataSet(cDatasetName)
    ''' <summary>
    ''' The only table in m_dsSearch. It is built in Reset and stays Nothing until then, so Count
    ''' and every fill or lookup need Reset to have run first.
    ''' </summary>
    Private m_dtSearch As DataTable

    Private Const cTableName As String = "TBL_Search"
    Private Const cDatasetName As String = "DS_Search"

    ''' <summary>
    ''' Shared by every lookup and by FillWithDataReader; each call to AnalyzeFast overwrites its
    ''' AreaCode, LocalCode and CountryCode, so read them right after the call.
    ''' </summary>
    Private m_oNumberAnalyzer As New NumberAnalyzer

    Private m_ListView As ListView
    ''' <summary>
    ''' Holds a placeholder until SetListViewColumns finds an IsImageIndex property. Property names
    ''' never carry brackets, so until then no column sets a list icon.
    ''' </summary>
    Private m_sListViewIconFieldName As String = "[Unknown]"
    Private m_sCurrentFilterDescription As String
    Private m_dCreateDate As DateTime = Now
    ''' <summary>
    ''' Set True only by SelectACTGuidDataRows when it finds rows. The similar-number and lookup
    ''' selections reset it to False.
    ''' </summary>
    Private m_bCurrentFilterIsCurrentActEntity As Boolean = False

    Public Overloads Sub Reset()
        ' Rows are discarded and the table is rebuilt from a fresh CallHistoryItem, so its columns
        ' always follow the current attribute mappings.
        m_dCreateDate = Now
        m_dsSearch.Clear()
        m_dtSearch = Nothing
        m_dtSearch = GetDataTableFromObject(New CallHistoryItem, cTableName)
        m_dsSearch.Tables.Add(m_dtSearch)
        ' The ListView is dropped as well, so a caller must assign ListView again after Reset
        ' before any Show method displays anything.
        m_ListView = Nothing
    End Sub

    Public Property ListView() As ListView
        Get
            Return m_ListView
        End Get
        Set(ByVal Value As ListView)
            m_ListView = Value
            ' Assigning a list rebuilds its columns at once, and it also records which field
            ' drives the item icon.
            SetListViewColumns()
        End Set
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Return m_dtSearch.Rows.Count
        End Get
    End Property

    Public ReadOnly Property CurrentFilterDescription() As String
        Get
            Return m_sCurrentFilterDescription
        End Get
    End Property

    Public ReadOnly Property CurrentFilterIsCurrentActEntity() As Boolean
        Get
            Return m_bCurrentFilterIsCurrentActEntity
        End Get
    End Property

    Public ReadOnly Property CreateDate() As Date
        Get
            Return m_dCreateDate
        End Get
    End Property

    ''' <summary>
    ''' RecordCount only feeds the splash-screen progress bar. The rows themselves are counted from
    ''' the reader.
    ''' </summary>
    Public Sub FillWithDataReader(ByVal oDataReader As IDataReader, Optional ByVal RecordCount As Integer = -1)
        If oDataReader Is Nothing Then Exit Sub
        Dim MatchingColumns(m_dtSearch.Columns.Count - 1) As Integer
        Dim bFound As Boolean
        Dim oNewRow As DataRow
        Dim i As Integer
        Dim j As Integer
        Dim iCount As Integer
        Dim sData As String

        ' Maps each cache column to a reader field by name, ignoring case. Columns with no
        ' matching field get -1 and stay null in every new row.
        For i = 0 To m_dtSearch.Columns.Count - 1
            bFound = False
            For j = 0 To oDataReader.FieldCount - 1
                If m_dtSearch.Columns(i).ColumnName.ToLower = oDataReader.GetName(j).ToLower() Then
                    MatchingColumns(i) = j
                    bFound = True
                    Exit For
                End If
            Next

            If Not bFound Then
                MatchingColumns(i) = -1
            End If
        Next

        While oDataReader.Read
            iCount += 1
            ' Progress is reported once every 100 rows, for example at rows 100, 200 and 300, so
            ' small loads never touch the splash screen.
            If iCount Mod 100 = 0 Then PrintStatus(String.Empty, iCount, RecordCount)

            oNewRow = m_dtSearch.NewRow
            For i = 0 To m_dtSearch.Columns.Count - 1
                ' The unique column is the primary key built in GetDataTableFromObject. It always
                ' gets a fresh Guid and never a reader value, so GetItem can find rows by that
                ' Guid.
                If m_dtSearch.Columns(i).Unique Then
                    oNewRow(i) = Guid.NewGuid
                Else
                    If MatchingColumns(i) > -1 Then
                        ' Text columns with a size limit are cut to MaxLength. For example, with
                        ' MaxLength 5 the value "ABCDEFG" is stored as "ABCDE". A DBNull leaves
                        ' the cell null.
                        If m_dtSearch.Columns(i).MaxLength > 0 Then
                            If Not Convert.IsDBNull(oDataReader.Item(MatchingColumns(i))) Then
                                sData = oDataReader.Item(MatchingColumns(i)).ToString
                                If sData.Length <= m_dtSearch.Columns(i).MaxLength Then
                                    oNewRow(i) = sData
                                Else
                                    oNewRow(i) = sData.Substring(0, m_dtSearch.Columns(i).MaxLength)
                                End If
                            End If
                        Else
                            oNewRow(i) = oDataReader.Item(MatchingColumns(i))
                        End If
                    End If
                End If
            Next

            ' Reads the CallNumber and CallCountryCode columns by name, so the reader must supply
            ' both, or they stay null and turn into empty strings here.
            m_oNumberAnalyzer.AnalyzeFast(oNewRow("CallNumber").ToString, oNewRow("CallCountryCode").ToString, g_Configuration.Tapi.AddZeroToNumberWhileMissing)
            ' The stored number becomes area code plus local code, with the country code in its
            ' own column. The lookups below match against this form.
            sData = m_oNumberAnalyzer.AreaCode & m_oNumberAnalyzer.LocalCode
            oNewRow("CallNumber") = sData
            oNewRow("CallCountryCode") = m_oNumberAnalyzer.CountryCode

            ' Rows whose rebuilt number is blank are dropped and never enter the cache.
            If Not String.IsNullOrEmpty(sData.Trim) Then
                m_dtSearch.Rows.Add(oNewRow)
            End If
        End While

        ' Marks all added rows unchanged, so later Delete calls remove them for good once
        ' TryRemoveData accepts changes.
        m_dtSearch.AcceptChanges()
    End Sub

    ''' <summary>
    ''' Deletes every cached row of one ACT record. It returns True only when at least one row
    ''' matched and sets CountRemoved to the number deleted. An empty source or ID, a failing
    ''' filter, or zero matches all give False.
    ''' </summary>
    Private Function TryRemoveData(ByVal RecordSource As String, ByVal RecordType As CallHistoryItemTypes, ByVal RecordID As String, ByRef CountRemoved As Integer) As Boolean
        Dim oRows() As DataRow
        Dim hRow As Integer
        Dim sFilter As String
        Dim sSort As String = String.Empty
        Dim bResult As Boolean = False
        CountRemoved = 0

        If String.IsNullOrEmpty(RecordSource) Or String.IsNullOrEmpty(RecordID) Then
            Exit Function
        End If

        ' Only RecordSource has its quotes doubled. With no wildcard in it, LIKE compares it as
        ' whole text.
        sFilter = String.Format("RecordID='{0}' AND RecordSource LIKE '{1}' AND RecordType={2}", RecordID, Replace(RecordSource, "'", "''"), CInt(RecordType))
        Try
            oRows = m_dtSearch.Select(sFilter, sSort)
        Catch ex As Exception
            SetError(ex.Message)
            Exit Function
        End Try

        If Not oRows Is Nothing Then
            If oRows.Length > 0 Then
                For hRow = 0 To oRows.Length - 1
                    oRows(hRow).Delete()
                Next

                ' Accepting changes right after Delete takes the rows out of the table, so Count
                ' drops at once.
                m_dtSearch.AcceptChanges()
                CountRemoved = oRows.Length
                bResult = True
            End If
        End If

        Return bResult
    End Function

    ''' <summary>
    ''' Refreshes one ACT record in the cache by removing its rows and then importing it again. A
    ''' record type outside the three ACT types exits with False and sets no error.
    ''' </summary>
    Public Function TryUpdateACTData(ByVal SourceName As String, ByVal Server As String, ByVal Database As String, ByVal Tag As String, ByVal RecordID As String, ByVal RecordType As CallHistoryItemTypes) As Boolean
        Dim iRemovedCount As Integer
        Dim bResult As Boolean = False
        ClearError()

        If String.IsNullOrEmpty(Server) Or String.IsNullOrEmpty(Database) Or String.IsNullOrEmpty(RecordID) Or String.IsNullOrEmpty(SourceName) Then
            ' Both messages are recorded, the specific one first and then the general update
            ' error.
            SetError(CallSearchManagerRes.ErrorMissingValueForAParameter) ' "Error while updating ACT data: A needed parameter is empty!")
            SetError(CallSearchManagerRes.ErrorWhileUpdatingACTDataInSearchCache)  ' "Error while updating the ACT data in the search cache.")
            Exit Function
        ElseIf Not (RecordType = CallHistoryItemTypes.ACTContact Or RecordType = CallHistoryItemTypes.ACTCompany Or RecordType = CallHistoryItemTypes.ACTGroup) Then
            Exit Function
        End If

        ' A False result covers both a failed filter and zero matching rows. Either way the
        ' re-import below still runs.
        If Not TryRemoveData(SourceName, RecordType, RecordID, iRemovedCount) Then
            SetError(CallSearchManagerRes.ErrorWhileUpdatingACTDataInSearchCache) ' "Error while updating the ACT data in the search cache.")
        End If

        If Not TryAddACTData(SourceName, Server, Database, Tag, RecordID, RecordType, iRemovedCount) Then
            SetError(CallSearchManagerRes.ErrorWhileUpdatingACTDataInSearchCache)   ' "Error while updating the ACT data in the search cache.")
        End If

        ' Once the parameter checks pass, errors from the two steps are only recorded through
        ' SetError and the result is True.
        bResult = True
        Return bResult
    End Function

    ''' <summary>
    ''' Imports a single ACT record through ImporterACT and appends its rows. An error from Start
    ''' returns False before anything is read.
    ''' </summary>
    Private Function TryAddACTData(ByVal SourceName As String, ByVal Server As String, ByVal Database As String, ByVal Tag As String, ByVal RecordID As String, ByVal RecordType As CallHistoryItemTypes, ByRef CountAdded As Integer) As Boolean
        Dim oImporterACT As ImporterACT
        Dim bResult As Boolean = False
        ClearError()
        oImporterACT = New ImporterACT(SourceName, Server, Database, Tag, RecordType, RecordID)
        oImporterACT.Start()

        If oImporterACT.HasAnError Then
            SetError(CallSearchManagerRes.CantGetACTData & vbCrLf & oImporterACT.ErrorMessage)  ' "Can't get the ACT data" & vbCrLf & oImporterACT.ErrorMessage)
            Exit Function
        End If

        ' Only one Read is made here, unlike the loop in FillWithACTData. An error from it is
        ' recorded, yet any rows it reports are still loaded.
        oImporterACT.Read()

        If oImporterACT.HasAnError Then _
            SetError(CallSearchManagerRes.ErrorWhileGettingACTData & vbCrLf & oImporterACT.ErrorMessage) ' "Error while getting the ACT data." & vbCrLf & oImporterACT.ErrorMessage)

        If oImporterACT.RecordCount > 0 Then FillWithDataReader(oImporterACT.CurrentDataReader, oImporterACT.RecordCount)

        bResult = True
        Return bResult
    End Function

    ''' <summary>
    ''' Loads a whole ACT source. Each successful Read hands the importer's current reader to
    ''' FillWithDataReader, so rows accumulate across batches.
    ''' </summary>
    Public Sub FillWithACTData(ByVal SourceName As String, ByVal Server As String, ByVal Database As String, ByVal Tag As String)
        ClearError()

        Dim oImporterACT As New ImporterACT(SourceName, Server, Database, Tag)
        oImporterACT.Start()

        If oImporterACT.HasAnError Then
            SetError(CallSearchManagerRes.CantGetACTData & vbCrLf & oImporterACT.ErrorMessage)  ' "Can't get the ACT data" & vbCrLf & oImporterACT.ErrorMessage)
            Exit Sub
        End If

        While oImporterACT.Read
            ' A read error is recorded but does not stop the loop. Only a False return from Read
            ' ends it.
            If oImporterACT.HasAnError Then _
                SetError(CallSearchManagerRes.ErrorWhileGettingACTData & vbCrLf & oImporterACT.ErrorMessage) ' "Error while getting the ACT data." & vbCrLf & oImporterACT.ErrorMessage)

            If oImporterACT.RecordCount > 0 Then FillWithDataReader(oImporterACT.CurrentDataReader, oImporterACT.RecordCount)
        End While
    End Sub

    Public Function GetItem(ByVal CallSearchID As Guid) As CallHistoryItem
        ' Contains and Find work through the primary key set in GetDataTableFromObject. A Guid
        ' that is not cached gives Nothing, and a row that cannot be converted also gives Nothing.
        If m_dtSearch.Rows.Contains(CallSearchID) Then

            Return ConvertToHistoryItem(m_dtSearch.Rows.Find(CallSearchID))
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Fills the given item in place from the best cached match and returns that same instance.
    ''' With no match, or with an empty CallNumber, the item comes back unchanged.
    ''' </summary>
    Public Function GetMatchingCallItem(ByVal oCallItem As CallHistoryItem) As CallHistoryItem
        Dim sFilter As String
        Dim aFind() As DataRow
        Dim aMapDef As AttributeDataMapping
        Dim oPropInfo As System.Reflection.PropertyInfo
        Dim sLocalCallNumber As String
        Dim sLocalCountryCode As String
        Dim sValue As Object

        If oCallItem.CallNumber.Length = 0 Then Return oCallItem
        m_oNumberAnalyzer.AnalyzeFast(oCallItem.CallNumber, oCallItem.CallCountryCode, g_Configuration.Tapi.AddZeroToNumberWhileMissing)

        'find only with the same local phone number
        sLocalCallNumber = m_oNumberAnalyzer.LocalCode
        ' Asterisks are stripped from the local code before it is compared with the stored
        ' numbers.
        sLocalCallNumber = sLocalCallNumber.Replace("*", "")
        sLocalCountryCode = m_oNumberAnalyzer.CountryCode
        sFilter = String.Format("CallNumber='{0}' And CallCountryCode='{1}'", sLocalCallNumber, sLocalCountryCode)
        ' Sorting by RecordType means aFind(0), the row used below, is the one with the lowest
        ' RecordType.
        aFind = m_dtSearch.Select(sFilter, "RecordType")

        'second try: with the local phone area code
        If aFind.Length = 0 And m_oNumberAnalyzer.AreaCode.Length > 0 Then
            ' A leading zero of the area code is dropped before the prefix is added. For example,
            ' area "089" with local "123456" searches "89123456".
            If m_oNumberAnalyzer.AreaCode.IndexOf("0") = 0 Then
                sLocalCallNumber = m_oNumberAnalyzer.AreaCode.Substring(1) & sLocalCallNumber
            Else
                sLocalCallNumber = m_oNumberAnalyzer.AreaCode & sLocalCallNumber
            End If

            sFilter = String.Format("CallNumber='{0}' And CallCountryCode='{1}'", sLocalCallNumber, sLocalCountryCode)
            aFind = m_dtSearch.Select(sFilter, "RecordType")
        End If

        If aFind.Length > 0 Then
            'set the values into the given call item (but only if it isn't defined already)
            For Each oPropInfo In oCallItem.GetType.GetProperties
                aMapDef = GetAttributeDataMappingFromProperty(oPropInfo)
                With aMapDef
                    ' Only search-mapped, non-ID properties are copied, and CallNumber is skipped,
                    ' so the caller's number stays as it was passed in.
                    If .IsSearch And Not .IsID Then
                        If oPropInfo.Name <> "CallNumber" Then
                            sValue = aFind(0)(oPropInfo.Name)
                            If Not IsDBNull(sValue) Then
                                'convert the value to the specified type
                                If oPropInfo.PropertyType.IsEnum Then
                                    If [Enum].IsDefined(oPropInfo.PropertyType, sValue) Then
                                        sValue = [Enum].ToObject(oPropInfo.PropertyType, sValue)
                                    Else
                                        ' An undefined enum value stops copying at this property.
                                        ' Properties already set stay set, and the item is still
                                        ' returned.
                                        SetError(String.Format(CallSearchManagerRes.BadEnumerationValueInField, sValue.ToString, oPropInfo.Name))
                                        Exit For
                                    End If
                                Else
                                    sValue = Convert.ChangeType(sValue, oPropInfo.PropertyType)
                                End If

                                oPropInfo.SetValue(oCallItem, sValue, Nothing)
                            End If
                        End If
                    End If
                End With
            Next
        End If

        Return oCallItem
    End Function

    Public Sub ShowACTRecordsInListView(ByVal ACTGuid As String)
        Dim aRows() As DataRow
        Dim iRow As Integer
        Dim bShowRow As Boolean
        Dim oRow As DataRow
        Dim oCallItem As CallHistoryItem

        ' Without a bound ListView nothing happens, not even clearing.
        If m_ListView Is Nothing Then Exit Sub

        With m_ListView
            .Items.Clear()
            ' The list is cleared before this check, so an empty ID leaves an empty list.
            If ACTGuid.Length = 0 Then Exit Sub
            aRows = SelectACTGuidDataRows(ACTGuid)
            If aRows Is Nothing Then Exit Sub

            .BeginUpdate()
            For iRow = 0 To aRows.Length - 1
                oRow = aRows(iRow)
                bShowRow = True

                ' When fax numbers are hidden, each row is converted so its RecordPhoneField can
                ' be checked. Any field name containing "fax", in any letter case, hides the row.
                If g_Configuration.Tapi.DontShowFaxNumbers Then
                    oCallItem = ConvertToHistoryItem(oRow)

                    If Not oCallItem Is Nothing Then
                        If Not String.IsNullOrEmpty(oCallItem.RecordPhoneField) Then
                            If oCallItem.RecordPhoneField.ToLower.IndexOf("fax") >= 0 Then bShowRow = False
                        End If
                    End If
                End If

                If bShowRow Then AddDataRowToListView(oRow)
            Next

            ' Autosizing runs inside BeginUpdate and EndUpdate, so the list redraws only once.
            AutoSizeListViewColumns()
            .EndUpdate()
        End With
    End Sub

    Public Sub ShowSimilarRecordsInListView(ByVal oCallItem As CallHistoryItem)
        Dim aRows() As DataRow
        Dim iRow As Integer
        Dim oRow As DataRow

        If m_ListView Is Nothing Then Exit Sub

        With m_ListView
            .Items.Clear()
            ' The description is first set to "no entries"; SelectSimilarDataRows replaces it only
            ' when it runs. An empty number or "***" returns early and keeps the default.
            m_sCurrentFilterDescription = String.Format(CallSearchManagerRes.txtNoEntries)
            m_bCurrentFilterIsCurrentActEntity = False
            If oCallItem.CallNumber.Length = 0 Then Exit Sub
            If oCallItem.CallNumber = "***" Then Exit Sub
            aRows = SelectSimilarDataRows(oCallItem)
            If aRows Is Nothing Then Exit Sub

            .BeginUpdate()
            For iRow = 0 To aRows.Length - 1
                oRow = aRows(iRow)
                AddDataRowToListView(oRow)
            Next

            AutoSizeListViewColumns()
            .EndUpdate()
        End With
    End Sub

    Public Sub ShowRecordLookupInListView(ByVal sValue As String)
        Dim aRows() As DataRow
        Dim iRow As Integer
        Dim oRow As DataRow

        ClearError()

        If m_ListView Is Nothing Then Exit Sub

        With m_ListView
            .Items.Clear()
            ' Terms shorter than four characters only clear the list.
            If sValue.Length < 4 Then Exit Sub

            ' Brackets make a typed asterisk literal inside a LIKE pattern. For example, "ab*c"
            ' becomes "ab[*]c" and later the pattern "*ab[*]c*".
            sValue = sValue.Replace("*", "[*]")
            aRows = SelectLookupDataRows(sValue)
            If aRows Is Nothing Then Exit Sub

            .BeginUpdate()
            For iRow = 0 To aRows.Length - 1
                oRow = aRows(iRow)
                AddDataRowToListView(oRow)
            Next

            AutoSizeListViewColumns()
            .EndUpdate()
        End With
    End Sub

    ''' <summary>
    ''' Does nothing when no splash screen exists. A blank message updates only the progress bar.
    ''' </summary>
    Private Sub PrintStatus(ByVal Message As String, Optional ByVal CurrentValue As Integer = 0, Optional ByVal MaxValue As Integer = 100)
        If Not g_frmSplashScreen Is Nothing Then
            With g_frmSplashScreen
                .ProgressBar.Maximum = MaxValue
                .ProgressBar.Value = CurrentValue
                If Message.Length > 0 Then .PrintStatus(Message)
            End With
        End If
    End Sub

    ''' <summary>
    ''' Builds one column per property marked IsSearch, typed as the property. Size sets MaxLength,
    ''' and DisplayName, translated, becomes the caption that SetListViewItemValues matches against
    ''' list headers.
    ''' </summary>
    Private Function GetDataTableFromObject(ByVal DummyObject As Object, ByVal TableName As String) As DataTable
        Dim oColumn As DataColumn
        Dim oMapDef As AttributeDataMapping

        Dim oTable As New DataTable

        For Each oPropInfo As System.Reflection.PropertyInfo In DummyObject.GetType.GetProperties
            oMapDef = GetAttributeDataMappingFromProperty(oPropInfo)

            With oMapDef
                If .IsSearch Then
                    oColumn = New DataColumn(oPropInfo.Name)
                    oColumn.DataType = oPropInfo.PropertyType
                    If .Size > -1 Then oColumn.MaxLength = .Size

                    ' ID columns reject nulls, while every other column allows them.
                    If Not .IsID Then oColumn.AllowDBNull = True Else oColumn.AllowDBNull = False
                    If .DisplayName.Length > 0 Then oColumn.Caption = Translate(.DisplayName)

                    oTable.Columns.Add(oColumn)

                    'set the column as the primary key column
                    If .IsID Then oTable.Constraints.Add("PK_" & oPropInfo.Name, oColumn, True)
                End If
            End With
        Next

        Return oTable
    End Function

    ''' <summary>
    ''' Rebuilds the list's columns from CallHistoryItem. Only properties that are both IsDisplay
    ''' and IsSearch get a column, each 80 wide, aligned by its DbType.
    ''' </summary>
    Private Sub SetListViewColumns()
        Dim oAttributeDataMapping As AttributeDataMapping
        Dim oCallHistoryItem As CallHistoryItem
        Dim oColumn As ExtendedColumnHeader
        Dim oPropInfo As System.Reflection.PropertyInfo

        If m_ListView Is Nothing Then Exit Sub

        With m_ListView
            ' Clear removes both the items and the columns, so earlier rows vanish as well.
            .Clear()
            .BeginUpdate()
            oCallHistoryItem = New CallHistoryItem

            For Each oPropInfo In oCallHistoryItem.GetType.GetProperties
                oAttributeDataMapping = GetAttributeDataMappingFromProperty(oPropInfo)

                If (oAttributeDataMapping.IsDisplay) And (oAttributeDataMapping.IsSearch) Then
                    oColumn = New ExtendedColumnHeader
                    oColumn.Text = Translate(oAttributeDataMapping.DisplayName)
                    oColumn.DataType = oAttributeDataMapping.Type
                    oColumn.Width = 80

                    Select Case oColumn.DataType
                        Case DbType.String
                            oColumn.TextAlign = HorizontalAlignment.Left

                        Case DbType.Date
                            oColumn.TextAlign = HorizontalAlignment.Left

                        Case DbType.Time
                            oColumn.TextAlign = HorizontalAlignment.Right

                        Case DbType.Int16, DbType.Int32, DbType.Int64, DbType.UInt16, DbType.UInt32, DbType.UInt64
                            oColumn.TextAlign = HorizontalAlignment.Right

                        Case DbType.Currency, DbType.Decimal, DbType.Double, DbType.Single
                            oColumn.TextAlign = HorizontalAlignment.Right

                        Case DbType.Guid
                            oColumn.TextAlign = HorizontalAlignment.Left

                        Case DbType.Boolean
                            oColumn.TextAlign = HorizontalAlignment.Left

                        Case Else
                            MsgBox("Der Datentyp wurde noch nicht berücksichtigt. (" & oColumn.DataType.ToString & ")")
                            oColumn.TextAlign = HorizontalAlignment.Left
                    End Select

                    .Columns.Add(oColumn)
                End If

                ' Checked for every property, displayed or not. If several are marked, the last
                ' one found sets the icon field.
                If oAttributeDataMapping.IsImageIndex Then m_sListViewIconFieldName = oPropInfo.Name
            Next

            .EndUpdate()
        End With
    End Sub

    ''' <summary>
    ''' Copies each row value into the property of the same name. Null cells leave the property at
    ''' its default, and an undefined enum value makes the whole result Nothing after recording an
    ''' error.
    ''' </summary>
    Private Function ConvertToHistoryItem(ByVal oRow As DataRow) As CallHistoryItem
        Dim oHistoryItem As CallHistoryItem
        Dim oCol As DataColumn
        Dim oProp As System.Reflection.PropertyInfo
        Dim oValue As Object
        Dim hRow As Integer

        If oRow Is Nothing Then Return Nothing

        oHistoryItem = New CallHistoryItem
        For Each oProp In oHistoryItem.GetType.GetProperties
            For hRow = 0 To m_dtSearch.Columns.Count - 1
                oCol = m_dtSearch.Columns(hRow)
                If oCol.ColumnName = oProp.Name Then
                    oValue = oRow(hRow)
                    If IsDBNull(oValue) Then
                        Exit For
                    Else
                        'convert the value to the specified type
                        If oProp.PropertyType.IsEnum Then
                            oValue = oRow(hRow)
                            If [Enum].IsDefined(oProp.PropertyType, oValue) Then
                                oValue = [Enum].ToObject(oProp.PropertyType, oValue)
                            Else
                                SetError(String.Format(CallSearchManagerRes.BadEnumerationValueInField, oValue.ToString, oProp.Name))
                                Return Nothing
                            End If
                        Else
                            oValue = Convert.ChangeType(oValue, oProp.PropertyType)
                        End If
                    End If

                    oProp.SetValue(oHistoryItem, oValue, Nothing)
                    Exit For
                End If
            Next
        Next

        Return oHistoryItem
    End Function

    ''' <summary>
    ''' A width of -1 sizes a column to its longest item. It is used only when some cell is longer
    ''' than the header text, so short columns keep their width of 80.
    ''' </summary>
    Private Sub AutoSizeListViewColumns()
        Dim i As Integer
        Dim j As Integer

        If m_ListView Is Nothing Then Exit Sub
        With m_ListView
            For i = 0 To .Columns.Count - 1
                For j = 0 To .Items.Count - 1
                    Try
                        If .Items(j).SubItems.Item(i).Text.Length > .Columns.Item(i).Text.Length Then
                            .Columns.Item(i).Width = -1
                            Exit For
                        End If
                    Catch ex As Exception
                    End Try
                Next
            Next
        End With
    End Sub

    Private Sub AddDataRowToListView(ByVal oRow As DataRow)
        Dim oLVItem As ListViewItem

        If m_ListView Is Nothing Then Exit Sub
        oLVItem = New ListViewItem
        SetListViewItemValues(oLVItem, oRow)
        m_ListView.Items.Add(oLVItem)
    End Sub

    ''' <summary>
    ''' A list column is filled from the table column whose Caption equals the header text. Both
    ''' come from the same translated DisplayName, so columns without a DisplayName never match.
    ''' </summary>
    Private Sub SetListViewItemValues(ByVal oLVItem As ListViewItem, ByVal oRow As DataRow)
        Dim oCol As DataColumn
        Dim oColHeader As ExtendedColumnHeader
        Dim sAdd As String

        For Each oColHeader In m_ListView.Columns
            For Each oCol In m_dtSearch.Columns
                If oColHeader.Text = oCol.Caption Then
                    Select Case oCol.DataType.FullName
                        Case "System.String"
                            sAdd = oRow(oCol.Ordinal).ToString()

                        Case "System.TimeSpan"
                            sAdd = oRow(oCol.Ordinal).ToString
                            ' Cuts fractional seconds. For example, "01:02:03.4567890" has its
                            ' last dot at index 8 and becomes "01:02:03", while "1.02:03:04" keeps
                            ' its day dot at index 1.
                            If sAdd.LastIndexOf(".") > 4 Then sAdd = sAdd.Substring(0, sAdd.LastIndexOf("."))

                        Case "System.Single", "System.Double"
                            'Decimalzahlen
                            sAdd = FormatNumber(oRow(oCol.Ordinal), 2)

                        Case Else
                            sAdd = oRow(oCol.Ordinal).ToString()
                    End Select

                    If oColHeader.Index = 0 Then
                        'Erste Spalte
                        oLVItem.Text = sAdd
                    Else
                        ' Subitems are appended while the item has too few and replaced
                        ' afterwards. This relies on the headers being visited in index order.
                        If oLVItem.SubItems.Count < (oColHeader.Index + 1) Then
                            oLVItem.SubItems.Add(sAdd)
                        Else
                            oLVItem.SubItems(oColHeader.Index).Text = sAdd
                        End If
                    End If
                End If

                ' A value that is not a valid integer leaves the image index unchanged.
                If oCol.ColumnName = m_sListViewIconFieldName Then
                    'Set the value for imagelist
                    Try
                        oLVItem.ImageIndex = CInt(oRow(oCol.Ordinal))
                    Catch ex As Exception
                    End Try
                End If

                If oCol.Unique Then
                    ' The tag receives the row's Guid key, which callers can pass to GetItem.
                    oLVItem.Tag = oRow(oCol.Ordinal)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Properties without the attribute get a default AttributeDataMapping, whose flags decide
    ''' whether they take part.
    ''' </summary>
    Private Function GetAttributeDataMappingFromProperty(ByVal oProperty As System.Reflection.PropertyInfo) As AttributeDataMapping
        Dim vAttributes As Object()

        vAttributes = oProperty.GetCustomAttributes(GetType(AttributeDataMapping), False)

        If vAttributes.Length > 0 Then
            Return CType(vAttributes(0), AttributeDataMapping)
        Else
            Return New AttributeDataMapping
        End If
    End Function

    Private Function SelectSimilarDataRows(ByVal oCallItem As CallHistoryItem) As DataRow()
        Dim sFilter As String = String.Empty
        Dim sCountryCode As String
        Dim sLocalCall As String
        Dim sSort As String = "RecordType"
        Dim iLength As Integer

        If oCallItem.CallNumber.Length = 0 Then Return Nothing
        m_oNumberAnalyzer.AnalyzeFast(oCallItem.CallNumber, oCallItem.CallCountryCode, g_Configuration.Tapi.AddZeroToNumberWhileMissing)

        'find only with the same local phone number
        sCountryCode = m_oNumberAnalyzer.CountryCode
        sLocalCall = m_oNumberAnalyzer.LocalCode
        sLocalCall = sLocalCall.Replace("*", "")


        ' The match widens with length. Lengths 1 to 3 need an exact match, 4 to 6 a prefix match,
        ' and above 6 the last three digits are dropped. For example, "12345678" searches
        ' "12345*". An empty local code leaves the filter empty, and Select then returns every
        ' row.
        iLength = sLocalCall.Length
        Select Case iLength
            Case 1 To 3
                'Perfect match
                sFilter = String.Format("CallNumber='{0}' And CallCountryCode='{1}'", sLocalCall, sCountryCode)
            Case 4 To 6
                'Small number with the beginning part
                sFilter = String.Format("CallNumber Like '{0}*' And CallCountryCode='{1}'", sLocalCall, sCountryCode)
            Case Is > 6
                'Big number with the first part minus the last 3 digits
                sLocalCall = sLocalCall.Substring(0, sLocalCall.Length - 3)
                sFilter = String.Format("CallNumber Like '{0}*' And CallCountryCode='{1}'", sLocalCall, sCountryCode)
        End Select

        Dim out As DataRow() = m_dtSearch.Select(sFilter, sSort)

        'second try: with the local phone area code
        If out.Length = 0 And _
            m_oNumberAnalyzer.AreaCode.Length > 0 And _
            sLocalCall.Length >= 3 Then

            If m_oNumberAnalyzer.AreaCode.IndexOf("0") = 0 Then
                sLocalCall = m_oNumberAnalyzer.AreaCode.Substring(1) & sLocalCall
            Else
                sLocalCall = m_oNumberAnalyzer.AreaCode & sLocalCall
            End If

            sFilter = String.Format("CallNumber Like '{0}*' And CallCountryCode='{1}'", sLocalCall, sCountryCode)
            out = m_dtSearch.Select(sFilter, "RecordType")
        End If


        ' The description shows the last number tried, including the area-code prefix when the
        ' retry ran.
        m_sCurrentFilterDescription = String.Format(CallSearchManagerRes.txtSimilarNumbersWithX, sLocalCall)
        m_bCurrentFilterIsCurrentActEntity = False
        Return out
    End Function

    Private Function SelectLookupDataRows(ByVal sValue As String) As DataRow()
        Dim sSort As String = "RecordType"
        Dim sFilter As String
        Dim sRecordName As String
        Dim oResult() As DataRow = Nothing

        If sValue.Length = 0 Then Return Nothing
        ' Quotes are doubled and the term is wrapped in asterisks, so any part of number, name or
        ' location matches.
        sRecordName = "*" & Replace(sValue, "'", "''") & "*"

        sFilter = String.Format("CallNumber Like '{0}' Or RecordName Like '{0}' Or RecordLocation Like '{0}'", sRecordName)
        m_sCurrentFilterDescription = String.Format(CallSearchManagerRes.txtEntriesWithX, sValue)
        m_bCurrentFilterIsCurrentActEntity = False

        Try
            oResult = m_dtSearch.Select(sFilter, sSort)
        Catch ex As Exception
            ' A bad pattern is recorded and Nothing is returned, so the caller shows an empty
            ' list.
            SetError(CallSearchManagerRes.ErrorWhileSettingFilterForSearchCache & vbCrLf & ex.Message)
        End Try

        Return oResult
    End Function

    Private Function SelectACTGuidDataRows(ByVal ACTGuid As String) As DataRow()
        Dim sSort As String = ""
        Dim sFilter As String
        Dim oResult() As DataRow

        If ACTGuid.Length = 0 Then Return Nothing

        ' The ID goes into the filter as given.
        sFilter = String.Format("RecordID='{0}'", ACTGuid)

        oResult = m_dtSearch.Select(sFilter, sSort)
        If Not oResult Is Nothing AndAlso oResult.Length > 0 Then
            ' The entity name for the description comes from the first matching row.
            m_sCurrentFilterDescription = String.Format(CallSearchManagerRes.txtNumbersFromEntityX, oResult(0)("RecordName"))
            m_bCurrentFilterIsCurrentActEntity = True
        End If

        Return oResult
    End Function

    Private Function GetDataView(ByVal oCallItem As CallHistoryItem) As DataView
        Dim sFilter As String
        Dim sLocalCallNumber As String
        Dim sLocalCountryCode As String

        If oCallItem.CallNumber = "" Then
            ' This compares against the literal text NULL, not a database null.
            m_dtSearch.DefaultView.RowFilter = "CallNumber='NULL'"
        Else
            m_oNumberAnalyzer.AnalyzeFast(oCallItem.CallNumber, oCallItem.CallCountryCode, g_Configuration.Tapi.AddZeroToNumberWhileMissing)

            'find only with the same local phone number
            sLocalCountryCode = m_oNumberAnalyzer.CountryCode
            ' Uses the same length rule as SelectSimilarDataRows but with no area-code retry.
            ' Codes up to six digits must match exactly.
            If m_oNumberAnalyzer.LocalCode.Length > 6 Then
                sLocalCallNumber = m_oNumberAnalyzer.LocalCode.Substring(0, m_oNumberAnalyzer.LocalCode.Length - 3)
                sFilter = String.Format("CallNumber Like '{0}*' And CallCountryCode='{1}'", sLocalCallNumber, sLocalCountryCode)
            Else
                sLocalCallNumber = m_oNumberAnalyzer.LocalCode
                sFilter = String.Format("CallNumber='{0}' And CallCountryCode='{1}'", sLocalCallNumber, sLocalCountryCode)
            End If

            m_dtSearch.DefaultView.RowFilter = sFilter

            'sort RecordTypes descending
            m_dtSearch.DefaultView.Sort = "RecordType DESC"
        End If

        ' Returns the table's shared DefaultView, whose filter and sort now stay set for every
        ' other user of that view.
        Return m_dtSearch.DefaultView
    End Function
End Class
