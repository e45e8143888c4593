' Wraps one Act Opportunity: the constructor keeps the Act application and an error manager named
' after the runtime type, and loadByOpportunity stores the opportunity that Entity returns.
Imports Act.Framework.Opportunities
Imports System.String

Namespace Entity

	Public Class ActOpportunity
		Implements IHasErrorManager

		Private WithEvents oActApp As Act.UI.ActApplication

		Private oErrorManager As IErrorManager
		Private _Opportunity As Opportunity

#Region " IHasErrorManager Implementation "
		' The actual interface member
		Public ReadOnly Property ErrorManager() As IErrorManager Implements IHasErrorManager.ErrorManager
			Get
				Return Me.oErrorManager
			End Get
		End Property
#End Region

		Public ReadOnly Property Entity() As Opportunity
			Get
				Return Me._Opportunity
			End Get
		End Property

		Public Sub New(ByRef actApp As Act.UI.ActApplication)
			Try
				Me.oActApp = actApp
				Try
					If oErrorManager Is Nothing Then
						' GetType reports the instance's actual class, so a derived type gets its
						' own label; an exception here is discarded by the inner Catch and
						' ErrorManager stays Nothing.
						oErrorManager = New ErrorManager("Class: " & Me.GetType().FullName)
					End If
				Catch ex As System.Exception
				End Try
			Catch ex As System.Exception
				ErrorMsgBox(ex)
			End Try
		End Sub

		Public Function loadByOpportunity(ByVal Opportunity As Opportunity) As Integer
			Me._Opportunity = Opportunity
		End Function

	End Class
End Namespace
