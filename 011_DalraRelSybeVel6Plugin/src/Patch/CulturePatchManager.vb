Namespace Patch
    ''' <summary>
    ''' Culture patch: sets the culture and UI culture named in the patch configuration on the
    ''' host's UI thread.
    ''' </summary>
    Public Class CulturePatchManager
        Inherits ErrorHandling.BaseErrorMessage

        Private m_oACTApp As Act.UI.ActApplication

        Public Sub New(ByVal ACTApp As Act.UI.ActApplication)
            MyBase.New()
            m_oACTApp = ACTApp
        End Sub
    End Class
End Namespace
