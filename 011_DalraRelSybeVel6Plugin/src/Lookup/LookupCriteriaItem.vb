Namespace Lookup
    ''' <summary>
    ''' One criterion of a lookup: field, operator and value.
    ''' </summary>
    Public Class LookupCriteriaItem
        Public Sub New(ByVal Field As Fields.ActField, ByVal LookupOperator As Act.Framework.Lookups.OperatorEnum, ByVal Value As String)
            Me.Field = Field
            Me.[Operator] = LookupOperator
            Me.Value = Value
        End Sub
        Public Property Field As Fields.ActField
        Public Property [Operator] As Act.Framework.Lookups.OperatorEnum
        Public Property Value As String
    End Class
End Namespace
