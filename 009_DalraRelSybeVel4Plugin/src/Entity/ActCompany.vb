' Holds a single Act company reference for the plugin, together with an error manager, and exposes
' it read-only through Company once loadByCompany has stored it.
Imports System.Windows.Forms

Namespace Entity

    Public Class ActCompany
        Implements IHasErrorManager

#Region " Membervariables "
        Dim WithEvents oActApp As Act.UI.ActApplication

        Private oErrorManager As IErrorManager
        Private oCompany As Act.Framework.Companies.Company
#End Region

#Region " Properties "
        Public ReadOnly Property Company() As Act.Framework.Companies.Company
            Get
                Return oCompany
            End Get
        End Property

#End Region

#Region "IHasErrorManager Member"
        Public ReadOnly Property ErrorManager() As IErrorManager Implements IHasErrorManager.ErrorManager
            Get
                Return oErrorManager
            End Get
        End Property
#End Region


        ''' <summary>
        ''' Stores the application and creates the error manager; a failure while creating the
        ''' manager is ignored so that construction still completes, and any other error is shown in
        ''' a message box.
        ''' </summary>
        Sub New(ByRef actApp As Act.UI.ActApplication)
            Try
                oActApp = actApp

                Try
                    ' Fehlermanagement initialisieren
                    If oErrorManager Is Nothing Then
                        oErrorManager = New ErrorManager("Class: " & Me.GetType.FullName)
                    End If
                Catch ex As Exception
                    'Fehler ignorieren und selber weiterarbeiten
                End Try

            Catch ex As Exception
                MsgBox("Fehler in ActCompany.New()" & vbCrLf & vbCrLf & ex.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' Only stores the reference; Company returns Nothing until this has been called.
        ''' </summary>
        Public Function loadByCompany(ByVal company As Act.Framework.Companies.Company) As Integer
            oCompany = company
        End Function

    End Class
End Namespace
