''' <summary>A list column that knows the type of its values and its sort order, for sorting and shading.</summary>
Public Class ExtendedColumnHeader
    Inherits System.Windows.Forms.ColumnHeader

    Public Property DataType As DbType = DbType.String
    Public Property Sorting As SortOrder = SortOrder.None

End Class
