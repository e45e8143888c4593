Namespace AutoNum
    ''' <summary>
    ''' Numbers the records of a region: prefix, zero-padded counter, suffix.
    ''' </summary>
    Public Class AutoNumClass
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
