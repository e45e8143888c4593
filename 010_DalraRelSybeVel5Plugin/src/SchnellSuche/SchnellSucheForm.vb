' Declares the SchnellSucheForm class in the SchnellSuche namespace; it has no members here.
Namespace SchnellSuche
Public Class SchnellSucheForm

End Class
End Namespace
