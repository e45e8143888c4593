' Preset filter whose RadiusMode starts as Box, so ToCriterion builds a box.
Imports Act.Shared.Criterion

Namespace UmkreisSuche

    Public Class UmkreisFilterBoxed
        Inherits UmkreisFilter

        Public Sub New()
            Me.RadiusMode = UmkreisModes.Box
        End Sub

    End Class

End Namespace
