''' <summary>
''' Tells how a property of a call item is stored and shown: as a database column (IsDB), as a list
''' column (IsDisplay, with DisplayName translated by ModuleMain.Translate), in the search cache
''' (IsSearch), as the key (IsID) or as the image of a list row (IsImageIndex, IsStateIndex). Type is
''' the column type and Size the text length (-1: none). A property without it maps to nothing.
''' </summary>
<AttributeUsage(AttributeTargets.Property, AllowMultiple:=False)> _
Public Class AttributeDataMapping
    Inherits Attribute

    Public Property IsDB As Boolean
    Public Property IsDisplay As Boolean
    Public Property IsSearch As Boolean
    Public Property IsID As Boolean
    Public Property IsImageIndex As Boolean
    Public Property IsStateIndex As Boolean
    Public Property DisplayName As String = String.Empty
    Public Property Type As DbType = DbType.String
    Public Property Size As Integer = -1

End Class
