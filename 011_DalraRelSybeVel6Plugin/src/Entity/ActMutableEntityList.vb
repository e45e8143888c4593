' Holds the Act application and an error manager for a list of mutable entities; the constructor
' sets both, labelling the error manager with "Class: " plus the runtime type's full name.
Imports System.String
Imports Act.Framework.MutableEntities

Namespace Entity

	Public Class ActMutableEntityList
		Implements IHasErrorManager

		Private WithEvents oActApp As Act.UI.ActApplication

		Private oErrorManager As IErrorManager
		Private oMutableEntityList As MutableEntityList


#Region " IHasErrorManager Implementation "
		' The actual interface member
		Public ReadOnly Property ErrorManager() As IErrorManager Implements IHasErrorManager.ErrorManager
			Get
				Return Me.oErrorManager
			End Get
		End Property
#End Region


		Public Sub New(ByRef actApp As Act.UI.ActApplication)
			Try
				Me.oActApp = actApp
				Try
					If oErrorManager Is Nothing Then
						' A failure here is swallowed by the empty inner Catch, leaving
						' ErrorManager as Nothing.
						oErrorManager = New ErrorManager("Class: " & Me.GetType().FullName)
					End If
				Catch ex As System.Exception
				End Try
			Catch ex As System.Exception
				ErrorMsgBox(ex)
			End Try
		End Sub

	End Class

End Namespace
