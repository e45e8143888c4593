' Stores the application reference and creates an ErrorManager named after the runtime type. Apart
' from this constructor and the ErrorManager property the class has no members that act, and no
' shown code assigns or reads oMutableEntityList.
Imports System.Windows.Forms
Imports Act.Framework.MutableEntities
Imports Act.UI

Namespace Entity
	Public Class ActMutableEntityList
		Implements IHasErrorManager
#Region "Members"
        Private WithEvents oActApp As ActApplication
		Private oErrorManager As IErrorManager
		Private oMutableEntityList As MutableEntityList
#End Region

#Region "Properties"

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
                        ' An exception while creating the ErrorManager is swallowed, which leaves
                        ' ErrorManager returning Nothing.
                        oErrorManager = New ErrorManager("Class: " & Me.GetType.FullName)
                    End If
                Catch ex As Exception
                End Try
            Catch ex As Exception
                MsgBox("Fehler in ActMutableEntityList.New()" & vbCrLf & vbCrLf & ex.ToString)
            End Try
        End Sub
#End Region

#Region "Methods"
#End Region

    End Class
End Namespace
