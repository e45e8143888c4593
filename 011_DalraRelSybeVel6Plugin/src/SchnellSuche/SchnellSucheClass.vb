Namespace SchnellSuche
    ''' <summary>
    ''' Quick search: shows SchnellSucheForm and runs the lookup it asks for.
    ''' </summary>
    Public Class SchnellSucheClass
        Inherits ErrorHandling.BaseErrorMessage

        Private oActApp As Act.UI.ActApplication

        Public Sub New(ByVal actApp As Act.UI.ActApplication)
            MyBase.New()
            oActApp = actApp
        End Sub
    End Class
End Namespace
