Namespace Fields
    ''' <summary>
    ''' The fields of a region named by a list of field names.
    ''' </summary>
    Public Class ActFieldArray
    End Class
End Namespace
