' Holds one Act framework MutableEntity together with an ErrorManager named after the runtime
' class. loadByMutableEntity stores the reference it is given, and Entity returns it unchanged. It
' is Nothing until loadByMutableEntity has been called.
Imports System.Windows.Forms
Imports Act.Framework.MutableEntities
Imports Act.UI

Namespace Entity
	Public Class ActMutableEntity
		Implements IHasErrorManager
#Region "Members"
		Private WithEvents oActApp As ActApplication
		Private oErrorManager As IErrorManager
		Private oMutableEntity As MutableEntity
#End Region

#Region "Properties"

		Public ReadOnly Property Entity() As MutableEntity
			Get
				Return oMutableEntity
			End Get
		End Property

		Public ReadOnly Property ErrorManager() As IErrorManager Implements IHasErrorManager.ErrorManager
			Get
				Return oErrorManager
			End Get
		End Property
#End Region

#Region "Constructor"
		Public Sub New(ByRef actApp As ActApplication)
			Try
				oActApp = actApp

				Try
					If oErrorManager Is Nothing Then
						' Me.GetType gives the runtime type, so a subclass gets an error manager
						' named after itself.
						oErrorManager = New ErrorManager("Class: " & Me.GetType.FullName)
					End If
				Catch ex As Exception
				End Try
			Catch ex As Exception
				MsgBox("Fehler in ActMutableEntity.New()" & vbCrLf & vbCrLf & ex.ToString)
			End Try
		End Sub
#End Region

#Region "Methods"
		Public Function loadByMutableEntity(ByVal mutableEntity As MutableEntity) As Integer
			oMutableEntity = mutableEntity
		End Function

#End Region


	End Class
End Namespace
