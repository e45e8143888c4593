' Holds an Act company together with the Act application reference, and gives callers an error
' manager. The constructor stores the application and creates the error manager. loadByCompany
' then sets the company, which the Entity property returns.
Namespace Entity
Public Class ActCompany

    Implements IHasErrorManager

    Private WithEvents oActApp As Act.UI.ActApplication
    Private oErrorManager As IErrorManager
    Private _Company As Act.Framework.Companies.Company

    Public ReadOnly Property Entity() As Act.Framework.Companies.Company
        Get
            Return _Company
        End Get
    End Property

#Region "Implementation of IHasErrorManager"
    ReadOnly Property ErrorManager() As IErrorManager Implements IHasErrorManager.ErrorManager
        Get
            Return oErrorManager
        End Get
    End Property
#End Region

    Public Sub New(ByRef actApp As Act.UI.ActApplication)
        Try
            oActApp = actApp
            Try

                If oErrorManager Is Nothing Then
                    ' The label uses the full name of the instance's runtime type, so a subclass
                    ' would report its own name.
                    oErrorManager = New ErrorManager("Class: " & MyBase.GetType().FullName)
                End If

            Catch ex As Exception

            End Try
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    Public Function loadByCompany(ByVal company As Act.Framework.Companies.Company) As Integer

        ' Until this runs, Entity returns Nothing.
        _Company = company

    End Function


End Class
End Namespace
