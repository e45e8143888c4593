Namespace Patch
    ''' <summary>
    ''' Base of the patch items listed in the patch configuration.
    ''' </summary>
    Public Class PatchItemBase
    End Class
End Namespace
