' Builds a tree of ACT lookup conditions and flattens it into the Criteria array that
' Act.Framework.Lookups works with. Each unit is either a leaf holding LookupCriteriaItem entries
' (field, operator, value) or a node holding child units, as chosen by _bIsItemArray, and it
' carries the LogicalOperator that joins its own members. The constructors fill one of the two
' arrays, several of them by crossing search strings with fields. buildLookupCriteria first runs
' refreshItemCount down the whole tree to cache the non-null item counts. It then sizes the result
' from the root count, and the recursive buildSubCriteria writes each criterion into its slot,
' adding parenthesis counts at every unit boundary.
Imports DalraRel.SybeVel6.Plugin.MSGlobal
Imports Act.Framework.Lookups
Imports DalraRel.SybeVel6.Plugin.Fields

Namespace Lookup
    '''-----------------------------------------------------------------------------
    ''' Project	 : DalraRel.SybeVel6.Plugin.Lookup
    ''' Class	 : LookupCriteriaUnit
    ''' 
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' A class to create complex criterias for ACT lookups
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Class LookupCriteriaUnit

        ''' <summary>
        ''' Enclosing unit, set only through constructors or the Parent property; clone copies this
        ''' reference, and building criteria never reads it.
        ''' </summary>
        Private _Parent As LookupCriteriaUnit
        ''' <summary>
        ''' Selects which array is live: True means _ItemArray holds the leaf conditions, False
        ''' means _UnitArray holds child units and _ItemArray is Nothing.
        ''' </summary>
        Private _bIsItemArray As Boolean
        Private _ItemArray() As LookupCriteriaItem
        Private _UnitArray() As LookupCriteriaUnit
        ''' <summary>
        ''' Operator placed on every criterion inside this unit except the one that closes it, which
        ''' takes the operator handed down from the parent.
        ''' </summary>
        Private _LogicalOperator As LogicalOperator
        ''' <summary>
        ''' Cached count of non-null leaf items below this unit; only refreshItemCount updates it,
        ''' so it is stale after arrays change until that runs again.
        ''' </summary>
        Private _LastItemCount As Integer

        Private oActRegion As ActGlobal.ActRegion

        Public Property Parent() As LookupCriteriaUnit
            Get
                Return _Parent
            End Get
            Set(ByVal Value As LookupCriteriaUnit)
                _Parent = Value
            End Set
        End Property

        Public Property bIsItemArray() As Boolean
            Get
                Return _bIsItemArray
            End Get
            Set(ByVal Value As Boolean)
                _bIsItemArray = Value
            End Set
        End Property

        Public Property ItemArray() As LookupCriteriaItem()
            Get
                Return _ItemArray
            End Get
            Set(ByVal Value As LookupCriteriaItem())
                _ItemArray = Value
            End Set
        End Property

        Public Property UnitArray() As LookupCriteriaUnit()
            Get
                Return _UnitArray
            End Get
            Set(ByVal Value As LookupCriteriaUnit())
                _UnitArray = Value
            End Set
        End Property

        Public Property LogicalOperator() As LogicalOperator
            Get
                Return _LogicalOperator
            End Get
            Set(ByVal Value As LogicalOperator)
                _LogicalOperator = Value
            End Set
        End Property

        Public ReadOnly Property LastItemCount() As Integer
            Get
                Return _LastItemCount
            End Get
        End Property

        Public ReadOnly Property ActRegion() As ActGlobal.ActRegion
            Get
                Return oActRegion
            End Get
        End Property

        ''' <summary>
        ''' Counts non-null items recursively: a leaf counts its non-null entries, and a node sums
        ''' its children's counts while refreshing each child's cache on the way. Calling it on the
        ''' root therefore makes every LastItemCount in the tree current, which buildSubCriteria
        ''' relies on. An empty array yields 0, and the array of the active kind must not be
        ''' Nothing.
        ''' </summary>
        Public Function refreshItemCount() As Integer

            Dim RetVal As Integer
            Dim i As Integer

            If _bIsItemArray Then
                RetVal = 0
                For i = 0 To _ItemArray.Length - 1
                    If _ItemArray(i) IsNot Nothing Then
                        RetVal = RetVal + 1
                    End If
                Next
            Else
                RetVal = 0
                For i = 0 To _UnitArray.Length - 1
                    If _UnitArray(i) IsNot Nothing Then
                        RetVal = RetVal + _UnitArray(i).refreshItemCount()
                    End If
                Next
            End If

            _LastItemCount = RetVal
            Return RetVal

        End Function

        ''' <summary>
        ''' Leaves every field at its default, so _bIsItemArray is False and both arrays are Nothing
        ''' until the properties are set.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Sets only the parent and region; the arrays and the operator are left for the caller to
        ''' fill through the properties.
        ''' </summary>
        Public Sub New(ByRef NewParent As LookupCriteriaUnit, ByVal NewActRegion As ActGlobal.ActRegion)
            ' Here and in the other constructors, an exception is reported through ErrorMsgBox
            ' instead of being thrown, so the object can come back only partly set.
            Try

                _Parent = NewParent
                oActRegion = NewActRegion

            Catch SysEx As System.Exception
                ErrorMsgBox(SysEx)
            End Try
        End Sub

        ''' <summary>
        ''' Wraps an existing item array as a leaf; the array reference is stored, not copied.
        ''' </summary>
        Public Sub New(ByVal NewItemArray() As LookupCriteriaItem, ByVal NewLogicalOperator As LogicalOperator, ByVal NewActRegion As ActGlobal.ActRegion)
            Try

                _bIsItemArray = True
                _ItemArray = NewItemArray
                _UnitArray = Nothing
                _LogicalOperator = NewLogicalOperator
                oActRegion = NewActRegion

            Catch SysEx As System.Exception
                ErrorMsgBox(SysEx)
            End Try
        End Sub

        Public Sub New(ByVal NewItemArray() As LookupCriteriaItem, ByVal NewLogicalOperator As LogicalOperator, ByRef NewParent As LookupCriteriaUnit, ByVal NewActRegion As ActGlobal.ActRegion)
            Try

                _bIsItemArray = True
                _ItemArray = NewItemArray
                _UnitArray = Nothing
                _LogicalOperator = NewLogicalOperator
                _Parent = NewParent
                oActRegion = NewActRegion

            Catch SysEx As System.Exception
                ErrorMsgBox(SysEx)
            End Try
        End Sub

        ''' <summary>
        ''' Wraps an existing array of child units as a node; the children's own Parent values are
        ''' left as they are.
        ''' </summary>
        Public Sub New(ByRef NewUnitArray() As LookupCriteriaUnit, ByVal NewLogicalOperator As LogicalOperator, ByVal NewActRegion As ActGlobal.ActRegion)
            Try

                _bIsItemArray = False
                _ItemArray = Nothing
                _UnitArray = NewUnitArray
                _LogicalOperator = NewLogicalOperator
                oActRegion = NewActRegion

            Catch SysEx As System.Exception
                ErrorMsgBox(SysEx)
            End Try
        End Sub

        Public Sub New(ByRef NewUnitArray() As LookupCriteriaUnit, ByVal NewLogicalOperator As LogicalOperator, ByRef NewParent As LookupCriteriaUnit, ByVal NewActRegion As ActGlobal.ActRegion)
            Try

                _bIsItemArray = False
                _ItemArray = Nothing
                _UnitArray = NewUnitArray
                _LogicalOperator = NewLogicalOperator
                _Parent = NewParent
                oActRegion = NewActRegion

            Catch SysEx As System.Exception
                ErrorMsgBox(SysEx)
            End Try
        End Sub

        ''' <summary>
        ''' Single-condition leaf: one item for the field, operator and string, joined by And, with
        ''' the region taken from the field.
        ''' </summary>
        Public Sub New(ByVal SearchString As String, ByVal LookupOperator As Act.Framework.Lookups.OperatorEnum, ByVal Field As ActField)
            Try

                _bIsItemArray = True
                _LogicalOperator = Act.Framework.Lookups.LogicalOperator.And
                ReDim _ItemArray(0)
                _ItemArray(0) = New LookupCriteriaItem(Field, LookupOperator, SearchString)
                oActRegion = Field.ActRegion

            Catch SysEx As System.Exception
                ErrorMsgBox(SysEx)
            End Try
        End Sub

        ''' <summary>
        ''' One field matched against many strings: each string becomes its own item, so three
        ''' strings give three items joined by NewLogicalOperator.
        ''' </summary>
        Public Sub New(ByVal SearchStringArray() As String, ByVal LookupOperator As Act.Framework.Lookups.OperatorEnum, ByVal Field As ActField, ByVal NewLogicalOperator As LogicalOperator)
            Try

                _bIsItemArray = True
                _LogicalOperator = NewLogicalOperator

                ' IsEmpty and IsNotEmpty need no value, so the strings are ignored and a single
                ' item with a Nothing value is built instead of one item per string.
                If LookupOperator <> OperatorEnum.IsEmpty And LookupOperator <> OperatorEnum.IsNotEmpty Then
                    ReDim _ItemArray(SearchStringArray.Length - 1)
                    For i As Integer = 0 To SearchStringArray.Length - 1
                        _ItemArray(i) = New LookupCriteriaItem(Field, LookupOperator, SearchStringArray(i))
                    Next
                Else
                    ReDim _ItemArray(0)
                    _ItemArray(0) = New LookupCriteriaItem(Field, LookupOperator, CType(Nothing, String))
                End If

                oActRegion = Field.ActRegion

            Catch SysEx As System.Exception
                ErrorMsgBox(SysEx)
            End Try
        End Sub

        ''' <summary>
        ''' Same as the string-array, single-field constructor, and it also records the parent.
        ''' </summary>
        Public Sub New(ByVal SearchStringArray() As String, ByVal LookupOperator As Act.Framework.Lookups.OperatorEnum, ByVal Field As ActField, ByVal NewLogicalOperator As LogicalOperator, ByRef NewParent As LookupCriteriaUnit)
            Try

                _bIsItemArray = True
                _LogicalOperator = NewLogicalOperator
                _Parent = NewParent

                If LookupOperator <> OperatorEnum.IsEmpty And LookupOperator <> OperatorEnum.IsNotEmpty Then
                    ReDim _ItemArray(SearchStringArray.Length - 1)
                    For i As Integer = 0 To SearchStringArray.Length - 1
                        _ItemArray(i) = New LookupCriteriaItem(Field, LookupOperator, SearchStringArray(i))
                    Next
                Else
                    ReDim _ItemArray(0)
                    _ItemArray(0) = New LookupCriteriaItem(Field, LookupOperator, CType(Nothing, String))
                End If

                oActRegion = Field.ActRegion

            Catch SysEx As System.Exception
                ErrorMsgBox(SysEx)
            End Try
        End Sub

        ''' <summary>
        ''' One string tested against many fields, producing one item per field.
        ''' </summary>
        Public Sub New(ByVal SearchString As String, ByVal LookupOperator As Act.Framework.Lookups.OperatorEnum, ByVal FieldArray() As ActField, ByVal NewLogicalOperator As LogicalOperator)
            Try

                _bIsItemArray = True
                _LogicalOperator = NewLogicalOperator

                ' With no fields, the constructor exits early and leaves _ItemArray and the region
                ' unset, so refreshItemCount would then find no item array to count.
                If FieldArray Is Nothing Then Exit Sub
                If FieldArray.Length <= 0 Then Exit Sub
                ReDim _ItemArray(FieldArray.Length - 1)
                For i As Integer = 0 To FieldArray.Length - 1
                    _ItemArray(i) = New LookupCriteriaItem(FieldArray(i), LookupOperator, SearchString)
                Next
                ' The region comes from the first field only.
                oActRegion = FieldArray(0).ActRegion

            Catch SysEx As System.Exception
                ErrorMsgBox(SysEx)
            End Try
        End Sub

        ''' <summary>
        ''' Same as the previous constructor, and it also records the parent.
        ''' </summary>
        Public Sub New(ByVal SearchString As String, ByVal LookupOperator As Act.Framework.Lookups.OperatorEnum, ByVal FieldArray() As ActField, ByVal NewLogicalOperator As LogicalOperator, ByRef NewParent As LookupCriteriaUnit)
            Try

                _bIsItemArray = True
                _LogicalOperator = NewLogicalOperator
                _Parent = NewParent

                If FieldArray Is Nothing Then Exit Sub
                If FieldArray.Length <= 0 Then Exit Sub
                ReDim _ItemArray(FieldArray.Length - 1)
                For i As Integer = 0 To FieldArray.Length - 1
                    _ItemArray(i) = New LookupCriteriaItem(FieldArray(i), LookupOperator, SearchString)
                Next
                oActRegion = FieldArray(0).ActRegion

            Catch SysEx As System.Exception
                ErrorMsgBox(SysEx)
            End Try
        End Sub

        ''' <summary>
        ''' Crosses every field with every string, stored field by field: for 2 fields and 3
        ''' strings, the array holds 6 items, and field 1 with string 2 sits at index 3*1+2 = 5.
        ''' </summary>
        Public Sub New(ByVal SearchStringArray() As String, ByVal LookupOperator As Act.Framework.Lookups.OperatorEnum, ByVal FieldArray() As ActField, ByVal NewLogicalOperator As LogicalOperator)
            Try

                _bIsItemArray = True
                _LogicalOperator = NewLogicalOperator

                If FieldArray Is Nothing Then Exit Sub
                If FieldArray.Length <= 0 Then Exit Sub
                ReDim _ItemArray(SearchStringArray.Length * FieldArray.Length - 1)
                For i As Integer = 0 To FieldArray.Length - 1
                    For j As Integer = 0 To SearchStringArray.Length - 1
                        _ItemArray((SearchStringArray.Length * i) + j) = New LookupCriteriaItem(FieldArray(i), LookupOperator, SearchStringArray(j))
                    Next
                Next
                oActRegion = FieldArray(0).ActRegion

            Catch SysEx As System.Exception
                ErrorMsgBox(SysEx)
            End Try
        End Sub

        ''' <summary>
        ''' Same cross product as the previous constructor, and it also records the parent.
        ''' </summary>
        Public Sub New(ByVal SearchStringArray() As String, ByVal LookupOperator As Act.Framework.Lookups.OperatorEnum, ByVal FieldArray() As ActField, ByVal NewLogicalOperator As LogicalOperator, ByRef NewParent As LookupCriteriaUnit)
            Try

                _bIsItemArray = True
                _LogicalOperator = NewLogicalOperator
                _Parent = NewParent

                If FieldArray Is Nothing Then Exit Sub
                If FieldArray.Length <= 0 Then Exit Sub
                ReDim _ItemArray(SearchStringArray.Length * FieldArray.Length - 1)
                For i As Integer = 0 To FieldArray.Length - 1
                    For j As Integer = 0 To SearchStringArray.Length - 1
                        _ItemArray((SearchStringArray.Length * i) + j) = New LookupCriteriaItem(FieldArray(i), LookupOperator, SearchStringArray(j))
                    Next
                Next
                oActRegion = FieldArray(0).ActRegion

            Catch SysEx As System.Exception
                ErrorMsgBox(SysEx)
            End Try
        End Sub

        ''' <summary>
        ''' Makes a shallow copy: the new unit shares the same item or unit array and parent, and
        ''' its LastItemCount starts at 0 until refreshItemCount runs. Returns Nothing if
        ''' construction fails.
        ''' </summary>
        Public Function clone() As LookupCriteriaUnit
            Try
                If _bIsItemArray Then
                    Return New LookupCriteriaUnit(_ItemArray, _LogicalOperator, _Parent, oActRegion)
                Else
                    Return New LookupCriteriaUnit(_UnitArray, _LogicalOperator, _Parent, oActRegion)
                End If
            Catch SysEx As System.Exception
                ErrorMsgBox(SysEx)
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Entry point for a root unit. It refreshes the counts, allocates exactly one slot per
        ''' non-null item and fills them from index 0 with no outer parentheses. Returns Nothing
        ''' when the tree has no items or an exception is reported.
        ''' </summary>
        Public Function buildLookupCriteria(ByRef _ACTFramework As Act.Framework.ActFramework) As Act.Framework.Lookups.Criteria()
            Try

                refreshItemCount()
                If _LastItemCount > 0 Then
                    Dim RetVal(_LastItemCount - 1) As Act.Framework.Lookups.Criteria

                    ' The root passes Nothing as the closing operator, so the final criterion gets
                    ' the LogicalOperator default value.
                    buildSubCriteria(Me, RetVal, _ACTFramework, 0, 0, 0, Nothing)
                    Return RetVal
                Else
                    Return Nothing
                End If

            Catch SysEx As System.Exception
                ErrorMsgBox(SysEx)
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Writes the criteria of CriteriaUnit into LookupCriteria starting at StartingIndex.
        ''' LeftParenthesis and RightParenthesis are the extra brackets the caller wants opened
        ''' before the first criterion and closed after the last one. NextLogicalOperator is the
        ''' operator the caller wants on the last criterion. Example: a root Or node with leaf A
        ''' (two items joined by And) and leaf B (one item) gives [And,L2,R0], [Or,L0,R1] and
        ''' [default,L1,R2], with 3 opening and 3 closing brackets.
        ''' </summary>
        Private Sub buildSubCriteria(ByRef CriteriaUnit As LookupCriteriaUnit, ByRef LookupCriteria() As Act.Framework.Lookups.Criteria, ByRef _ACTFramework As Act.Framework.ActFramework, ByVal StartingIndex As Integer, ByVal LeftParenthesis As Byte, ByVal RightParenthesis As Byte, ByVal NextLogicalOperator As LogicalOperator)
            Dim i As Integer
            Dim j As Integer

            Try

                If CriteriaUnit Is Nothing Then Exit Sub
                ' Relies on LastItemCount having been refreshed beforehand; a unit with no items
                ' writes nothing and consumes no slots.
                If CriteriaUnit.LastItemCount = 0 Then Exit Sub
                If CriteriaUnit.bIsItemArray Then

                    ' j counts only the non-null items written so far, so null entries leave no
                    ' gaps in the output.
                    j = 0
                    For i = 0 To CriteriaUnit.ItemArray.Length - 1
                        If CriteriaUnit.ItemArray(i) IsNot Nothing Then
                            ' For several items, the first opens this unit's bracket plus the
                            ' inherited ones, the last closes them and takes the caller's
                            ' operator, and the ones between carry neither.
                            If CriteriaUnit.LastItemCount > 1 Then
                                Select Case j
                                    Case 0
                                        LookupCriteria(StartingIndex + j) = New Criteria( _
                                        CriteriaUnit.LogicalOperator, _
                                        CType(LeftParenthesis + 1, Byte), _
                                        CType(0, Byte), _
                                        getColumn(_ACTFramework, CriteriaUnit.ItemArray(i).Field), _
                                        CriteriaUnit.ItemArray(i).Operator, _
                                        CriteriaUnit.ItemArray(i).Value _
                                        )
                                    ' Matches only when j is the final position; since
                                    ' LastItemCount exceeds 1 here, Case 0 cannot coincide with
                                    ' it.
                                    Case CriteriaUnit.LastItemCount - 1
                                        LookupCriteria(StartingIndex + j) = New Criteria( _
                                        NextLogicalOperator, _
                                        CType(0, Byte), _
                                        CType(RightParenthesis + 1, Byte), _
                                        getColumn(_ACTFramework, CriteriaUnit.ItemArray(i).Field), _
                                        CriteriaUnit.ItemArray(i).Operator, _
                                        CriteriaUnit.ItemArray(i).Value _
                                        )
                                    Case Else
                                        LookupCriteria(StartingIndex + j) = New Criteria( _
                                        CriteriaUnit.LogicalOperator, _
                                        CType(0, Byte), _
                                        CType(0, Byte), _
                                        getColumn(_ACTFramework, CriteriaUnit.ItemArray(i).Field), _
                                        CriteriaUnit.ItemArray(i).Operator, _
                                        CriteriaUnit.ItemArray(i).Value _
                                        )
                                End Select
                                j = j + 1
                            Else
                                ' A lone item both opens and closes its bracket and carries the
                                ' caller's operator directly.
                                LookupCriteria(StartingIndex + j) = New Criteria( _
                                NextLogicalOperator, _
                                CType(LeftParenthesis + 1, Byte), _
                                CType(RightParenthesis + 1, Byte), _
                                getColumn(_ACTFramework, CriteriaUnit.ItemArray(i).Field), _
                                CriteriaUnit.ItemArray(i).Operator, _
                                CriteriaUnit.ItemArray(i).Value _
                                )
                            End If
                        End If
                    Next
                Else
                    ' In this branch, j is the running offset in items, advanced by each
                    ' contributing child's count so that the children write into consecutive
                    ' slots.
                    j = 0
                    For i = 0 To CriteriaUnit.UnitArray.Length - 1
                        If CriteriaUnit.UnitArray(i) IsNot Nothing Then
                            If CriteriaUnit.UnitArray(i).LastItemCount > 0 Then
                                ' Equal counts mean this child supplies every item of the unit, so
                                ' it takes the else path and gets both the opening and closing
                                ' brackets.
                                If CriteriaUnit.LastItemCount <> CriteriaUnit.UnitArray(i).LastItemCount Then
                                    Select Case j
                                        Case 0
                                            ' The first contributing child opens the bracket and
                                            ' ends with this unit's operator, linking it to the
                                            ' next child.
                                            buildSubCriteria(CriteriaUnit.UnitArray(i), LookupCriteria, _ACTFramework, StartingIndex, CType(LeftParenthesis + 1, Byte), CType(0, Byte), CriteriaUnit.LogicalOperator)
                                        ' Offset plus child count equals the total only for the
                                        ' last contributing child, so this child closes the
                                        ' bracket and receives the caller's operator.
                                        Case CriteriaUnit.LastItemCount - CriteriaUnit.UnitArray(i).LastItemCount
                                            buildSubCriteria(CriteriaUnit.UnitArray(i), LookupCriteria, _ACTFramework, StartingIndex + j, CType(0, Byte), CType(RightParenthesis + 1, Byte), NextLogicalOperator)
                                        Case Else
                                            buildSubCriteria(CriteriaUnit.UnitArray(i), LookupCriteria, _ACTFramework, StartingIndex + j, CType(0, Byte), CType(0, Byte), CriteriaUnit.LogicalOperator)
                                    End Select
                                    ' Children that are null or have no items are skipped above
                                    ' without moving j, so the first and last cases fall on the
                                    ' outermost children that have items.
                                    j = j + CriteriaUnit.UnitArray(i).LastItemCount
                                Else
                                    buildSubCriteria(CriteriaUnit.UnitArray(i), LookupCriteria, _ACTFramework, StartingIndex, CType(LeftParenthesis + 1, Byte), CType(RightParenthesis + 1, Byte), NextLogicalOperator)
                                End If
                            End If
                        End If
                    Next
                End If

            Catch SysEx As System.Exception
                ErrorMsgBox(SysEx)
            End Try
        End Sub

        ''' <summary>
        ''' Resolves the ACT criteria column for the field's Descriptor through the framework's
        ''' Lookups. On an exception it reports the error and returns Nothing, and the criterion is
        ''' then built with that Nothing column.
        ''' </summary>
        Private Function getColumn(ByRef _ACTFramework As Act.Framework.ActFramework, ByVal Field As ActField) As Act.Framework.Lookups.CriteriaColumn
            Try

                Return _ACTFramework.Lookups.GetCriteriaColumn(Field.Descriptor)

            Catch SysEx As System.Exception
                ErrorMsgBox(SysEx)
            End Try
            Return Nothing
        End Function

    End Class

End Namespace
