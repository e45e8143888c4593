' Sorts ListView rows by the text of one subitem column, reading that text according to a DbType
' so that numbers, dates, times and GUIDs sort by value rather than alphabetically. Being an
' IComparer over ListViewItems, it fits ListView.ListViewItemSorter, and its properties let the
' column, type and direction change between sorts. Compare returns 0, meaning equal, whenever a
' cast, column lookup or parse fails. It negates the result for descending order.
Imports System.Windows.Forms.ListViewItem

Public Class ListViewComparer
    Implements IComparer

    Private m_DataType As DbType
    Private m_Direction As SortOrder
    Private m_ColumnIndex As Integer

    Public Property SortDirection() As SortOrder
        Get
            SortDirection = m_Direction
        End Get
        Set(ByVal Value As SortOrder)
            m_Direction = Value
        End Set
    End Property
    Public Property DataType() As DbType
        Get
            DataType = m_DataType
        End Get
        Set(ByVal Value As DbType)
            m_DataType = Value
        End Set
    End Property
    Public Property ColumnIndex() As Integer
        Get
            ColumnIndex = m_ColumnIndex
        End Get
        Set(ByVal Value As Integer)
            m_ColumnIndex = Value
        End Set
    End Property

    ''' <summary>
    ''' Example for an Int32 column: "9" against "10" compares 9 with 10 and gives a negative
    ''' result, whereas plain text order would put "10" first. With Descending the sign flips.
    ''' </summary>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim item1 As ListViewItem
        Dim item2 As ListViewItem


        ' Arguments that are not ListViewItems compare as equal instead of throwing.
        Try
            item1 = DirectCast(x, ListViewItem)
            item2 = DirectCast(y, ListViewItem)
        Catch ex As Exception
            Compare = 0
            Exit Function
        End Try

        Dim s1 As String
        Dim s2 As String
        ' A row with fewer than ColumnIndex + 1 subitems throws here and is treated as equal.
        Try
            s1 = item1.SubItems(m_ColumnIndex).Text
            s2 = item2.SubItems(m_ColumnIndex).Text
        Catch ex As Exception
            Compare = 0
            Exit Function
        End Try


        Select Case m_DataType

            Case DbType.AnsiString, DbType.String, _
                DbType.AnsiStringFixedLength, _
                DbType.StringFixedLength
                Compare = s1.CompareTo(s2)

            Case DbType.Byte
                Try
                    Compare = CByte(s1).CompareTo(CByte(s2))
                Catch ex As Exception
                    Compare = 0
                    Exit Function
                End Try

            Case DbType.Int16
                Try
                    Compare = CShort(s1).CompareTo(CShort(s2))
                Catch ex As Exception
                    Compare = 0
                    Exit Function
                End Try

            Case DbType.Int32
                Try
                    Compare = CInt(s1).CompareTo(CInt(s2))
                Catch ex As Exception
                    Compare = 0
                    Exit Function
                End Try
            Case DbType.Int64
                Try
                    Compare = CLng(s1).CompareTo(CLng(s2))
                Catch ex As Exception
                    Compare = 0
                    Exit Function
                End Try

            ' Unsigned types are parsed into a wider type so their full range fits: UInt16 into
            ' Integer, UInt32 into Long and UInt64 into Double.
            Case DbType.UInt16
                Try
                    Compare = CInt(s1).CompareTo(CInt(s2))
                Catch ex As Exception
                    Compare = 0
                    Exit Function
                End Try

            Case DbType.UInt32
                Try
                    Compare = CLng(s1).CompareTo(CLng(s2))
                Catch ex As Exception
                    Compare = 0
                    Exit Function
                End Try

            Case DbType.UInt64
                Try
                    Compare = CDbl(s1).CompareTo(CDbl(s2))
                Catch ex As Exception
                    Compare = 0
                    Exit Function
                End Try

            Case DbType.Currency, DbType.Decimal, _
                DbType.Double, DbType.VarNumeric
                Try
                    Compare = CDbl(s1).CompareTo(CDbl(s2))
                Catch ex As Exception
                    Compare = 0
                    Exit Function
                End Try

            Case DbType.Single
                Try
                    Compare = CSng(s1).CompareTo(CSng(s2))
                Catch ex As Exception
                    Compare = 0
                    Exit Function
                End Try

            ' CDate parses with the current culture's date formats, so the column text must follow
            ' them or rows compare as equal.
            Case DbType.Date, DbType.DateTime
                Try
                    Compare = CDate(s1).CompareTo(CDate(s2))
                Catch ex As Exception
                    Compare = 0
                    Exit Function
                End Try

            Case DbType.Time
                Try
                    Compare = TimeSpan.Parse(s1).CompareTo(TimeSpan.Parse(s2))
                Catch ex As Exception
                    Compare = 0
                    Exit Function
                End Try

            Case DbType.Guid
                Try
                    Compare = New System.Guid(s1).CompareTo(New System.Guid(s2))
                Catch ex As Exception
                    Compare = 0
                    Exit Function
                End Try

            ' Any other DbType falls back to text order.
            Case Else
                Compare = s1.CompareTo(s2)
        End Select

        ' Only Descending negates; Ascending and None keep the ascending result.
        If m_Direction = SortOrder.Descending Then
            Compare = -Compare
        End If
    End Function

    ''' <summary>
    ''' With the defaults, the given column sorts as text in ascending order.
    ''' </summary>
    Public Sub New(ByVal ColumnIndex As Integer, Optional ByVal DataType As DbType = DbType.String, Optional ByVal SortDirection As SortOrder = SortOrder.Ascending)
        m_ColumnIndex = ColumnIndex
        m_DataType = DataType
        m_Direction = SortDirection
    End Sub

End Class
