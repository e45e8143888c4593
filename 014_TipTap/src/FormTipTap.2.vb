Partial Public Class FormTipTap
    Inherits System.Windows.Forms.Form

#Region "Drives and Dialpads"

#End Region
#Region "Other Calls"
#End Region
#Region "Context Menu Strips"
#End Region
End Class
