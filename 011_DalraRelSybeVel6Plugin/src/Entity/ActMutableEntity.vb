' Wraps one Act mutable entity for the plugin: the constructor keeps the Act application and
' builds an error manager labelled with the runtime type name, and loadByMutableEntity then stores
' the entity that Entity hands back, which is Nothing until that call.
Imports System.String
Imports Act.Framework.MutableEntities

Namespace Entity

	Public Class ActMutableEntity
		Implements IHasErrorManager

		Private WithEvents oActApp As Act.UI.ActApplication

		Private oErrorManager As IErrorManager
		Private oMutableEntity As Act.Framework.MutableEntities.MutableEntity

#Region " IHasErrorManager Implementation "
		' The actual interface member
		Public ReadOnly Property ErrorManager() As IErrorManager Implements IHasErrorManager.ErrorManager
			Get
				Return Me.oErrorManager
			End Get
		End Property
#End Region


		Public ReadOnly Property Entity() As Act.Framework.MutableEntities.MutableEntity
			Get
				Return Me.oMutableEntity
			End Get
		End Property

		Public Sub New(ByRef actApp As Act.UI.ActApplication)
			Try
				Me.oActApp = actApp
				Try
					If oErrorManager Is Nothing Then
						' If creating the error manager throws, the empty inner Catch discards the
						' exception, so ErrorManager stays Nothing and ErrorMsgBox is not shown.
						oErrorManager = New ErrorManager("Class: " & Me.GetType().FullName)
					End If
				Catch ex As System.Exception
				End Try
			Catch ex As System.Exception
				ErrorMsgBox(ex)
			End Try
		End Sub

		Public Function loadByMutableEntity(ByVal mutableEntity As Act.Framework.MutableEntities.MutableEntity) As Integer
			Me.oMutableEntity = mutableEntity
		End Function


	End Class

End Namespace
