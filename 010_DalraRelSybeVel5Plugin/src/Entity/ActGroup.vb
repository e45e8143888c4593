' Wraps one Act.Framework group together with its own error manager. The constructor stores the
' application and creates the error manager, loadByGroup sets the group, and Entity returns it.
Imports Act.Framework.Contacts
Imports Act.Framework.Groups
Imports Act.UI

Namespace Entity
    Public Class ActGroup
        Implements IHasErrorManager

        'Diese Klasse beinhaltet die ActContact-Gruppe
        Private WithEvents oActApp As Act.UI.ActApplication
        Private oErrorManager As IErrorManager
        Private _Group As Act.Framework.Groups.Group

        'Property Accesemethods
        Public ReadOnly Property Entity() As Act.Framework.Groups.Group
            Get
                Return Me._Group
            End Get
        End Property

        Public ReadOnly Property ErrorManager() As IErrorManager Implements IHasErrorManager.ErrorManager
            Get
                Return Me.oErrorManager
            End Get
        End Property

        'New-Methode
        Public Sub New(ByRef actApp As Act.UI.ActApplication)
            Try
                Me.oActApp = actApp

                Try
                    If Me.oErrorManager Is Nothing Then
                        ' An exception while creating the error manager is swallowed, which leaves
                        ' ErrorManager returning Nothing.
                        Me.oErrorManager = New ErrorManager("Class: " & Me.GetType().FullName)
                    End If
                Catch ex As Exception
                End Try
            Catch ex As Exception
                MsgBox("Fehler in ActGroup.New()" & ControlChars.CrLf & ControlChars.CrLf & ex.ToString)
            End Try
        End Sub

        'Methode für die Datenbindung
        Public Function loadByGroup(ByVal group As Act.Framework.Groups.Group) As Integer
            ' Stores the caller's group object itself. Entity returns Nothing until this has run.
            Me._Group = group
        End Function
    End Class
End Namespace
