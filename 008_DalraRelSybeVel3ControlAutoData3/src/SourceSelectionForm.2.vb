Partial Public Class SourceSelectionForm
    Inherits System.Windows.Forms.Form

#Region " Static Fields."

#End Region

#Region " Static Methods."

#End Region

#Region " Instanced Fields."

#End Region

#Region " Constructors and Destructors."

#End Region

#Region " Properties."

#End Region

#Region " Methods."

#End Region

End Class
