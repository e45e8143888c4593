' Holds one company entity together with the host application reference and an error manager
' tagged with this class's full name. The constructor stores the application and creates the error
' manager. loadByCompany then sets the company that Entity returns, which stays Nothing until
' then.
Imports System.Data.OleDb
Imports System.Drawing
Imports Act.Framework
Imports Act.Framework.ActScript
Imports System.Web
Imports Act.Framework.Companies


Namespace Entity
    Public Class ActCompany
        Implements IHasErrorManager
        Private WithEvents oActApp As Act.UI.ActApplication
        Private oErrorManager As IErrorManager
        Private _Company As Company

        Public ReadOnly Property Entity() As Company
            Get
                Return _Company
            End Get
        End Property

        Public ReadOnly Property ErrorManager() As IErrorManager Implements IHasErrorManager.ErrorManager
            Get
                Return Me.oErrorManager
            End Get
        End Property

        Sub New(ByRef actApp As Act.UI.ActApplication)
            Try
                Me.oActApp = actApp
                ' This inner Try swallows any failure creating the error manager, which leaves
                ' ErrorManager as Nothing without showing a message.
                Try
                    If Me.oErrorManager Is Nothing Then
                        Me.oErrorManager = New ErrorManager("Class: " & Me.GetType.FullName)
                    End If
                Catch ex As System.Exception
                End Try
            Catch ex As System.Exception
                ' The full exception text appears in a dialog instead of being rethrown, so
                ' construction still completes.
                MsgBox("Fehler in ActCompany.New()" & vbNewLine & vbNewLine & ex.ToString)
            End Try
        End Sub

#Region " Befehlsauslöser "

        Public Function loadByCompany(ByVal company As Act.Framework.Companies.Company) As Integer
            ' The reference is stored as given, with no check, so passing Nothing clears the
            ' entity.
            Me._Company = company
        End Function
#End Region

    End Class
End Namespace
