Namespace ActPlus
Partial Public Class ActPlusClass

#Region "Declarations"

#End Region


End Class
End Namespace
