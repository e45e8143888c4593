' Stand-in for the CRM host's API (Act.Shared.ComponentModel): attributes that mark a class as a
' custom layout control for the host's layout designer.

Namespace Act.Shared.ComponentModel
    <AttributeUsage(AttributeTargets.Class)>
    Public Class CustomControlAttribute
        Inherits Attribute
        Public ReadOnly Property IsCustomControl As Boolean
        Public Sub New(isCustomControl As Boolean)
            Me.IsCustomControl = isCustomControl
        End Sub
    End Class

    <AttributeUsage(AttributeTargets.Class)>
    Public Class TabableAttribute
        Inherits Attribute
        Public ReadOnly Property Tabable As Boolean
        Public Sub New(tabable As Boolean)
            Me.Tabable = tabable
        End Sub
    End Class

    <AttributeUsage(AttributeTargets.Class)>
    Public Class LayoutToolboxItemFriendlyNameAttribute
        Inherits Attribute
    End Class
End Namespace
