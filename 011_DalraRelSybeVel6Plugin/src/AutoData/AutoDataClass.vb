Namespace AutoData
    ''' <summary>
    ''' Runs an AutoData item's VB source with the NetScript engine.
    ''' </summary>
    Public Class AutoDataClass
        Inherits ErrorHandling.BaseErrorMessage

        Private oActApp As Act.UI.ActApplication
        Private oActOpt As SybeVelManager

        Public Sub New(ByVal actApp As Act.UI.ActApplication, ByVal actOpt As SybeVelManager)
            MyBase.New()
            oActApp = actApp
            oActOpt = actOpt
        End Sub
    End Class
End Namespace
