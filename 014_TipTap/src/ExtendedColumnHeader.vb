''' <summary>A list column that knows the type of its values and its sort order, for sorting and shading.</summary>
Public Class ExtendedColumnHeader
    Inherits System.Windows.Forms.ColumnHeader

    Private m_Sorting As SortOrder = SortOrder.None

    Public Property DataType As DbType = DbType.String

    ''' <summary>The sort order; ImageIndex follows it (1 ascending, 2 descending, -1 unsorted), as the
    ''' form's closing keeps the column whose ImageIndex is above 0 as the sorted one.</summary>
    Public Property Sorting As SortOrder
        Get
            Return m_Sorting
        End Get
        Set(ByVal value As SortOrder)
            m_Sorting = value
            ImageIndex = If(value = SortOrder.None, -1, value)
        End Set
    End Property

End Class
