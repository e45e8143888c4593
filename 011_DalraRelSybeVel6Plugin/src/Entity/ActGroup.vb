' Wraps a Groups.Group together with the ActApplication given at construction and an error manager
' created per instance, and exposes the group through Entity after loadByGroup stores it.
Imports Act.Shared
Imports Act.UI
Imports Act.Framework

Namespace Entity

    Public Class ActGroup
        Implements IHasErrorManager
        Private WithEvents oActApp As ActApplication
        Private oErrorManager As IErrorManager
        Private _Group As Groups.Group
        Public ReadOnly Property Entity() As Groups.Group
            Get
                Return _Group
            End Get
        End Property

        Public ReadOnly Property ErrorManager() As IErrorManager Implements IHasErrorManager.ErrorManager
            Get
                Return oErrorManager
            End Get

        End Property

        Public Sub New(ByRef actApp As ActApplication)
            Try
                oActApp = actApp

                ' If creating the error manager throws, the exception is dropped here and
                ' ErrorManager then returns Nothing.
                Try
                    If (oErrorManager Is Nothing) Then
                        ' The label uses the runtime type's full name, so a derived class reports
                        ' under its own name.
                        oErrorManager = New ErrorManager("Class: " & Me.GetType().FullName)
                    End If
                Catch ex As Exception
                End Try
            Catch ex As Exception
                MSGlobal.ErrorMsgBox(ex)
            End Try
        End Sub
        ''' <summary>
        ''' Stores the given reference as is, with no null check, replacing any group set before.
        ''' </summary>
        Public Function loadByGroup(ByVal group As Groups.Group) As Integer
            _Group = group
        End Function
    End Class
End Namespace
