Namespace Lookup
    ''' <summary>
    ''' One criterion of a lookup: field, operator and value.
    ''' </summary>
    Public Class LookupCriteriaItem
        Public Sub New(ByVal Field As Fields.ActField, ByVal LookupOperator As Act.Framework.Lookups.OperatorEnum, ByVal SearchString As String)
            Me.Field = Field
            Me.LookupOperator = LookupOperator
            Me.SearchString = SearchString
        End Sub
        Public Property Field As Fields.ActField
        Public Property LookupOperator As Act.Framework.Lookups.OperatorEnum
        Public Property SearchString As String
    End Class
End Namespace
