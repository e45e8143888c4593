''' <summary>
''' Class attribute that holds a preference class version string, set by the constructor and
''' readable or changeable through PrefClassVersion.
''' </summary>
<AttributeUsageAttribute(AttributeTargets.Class)> Public Class PrefClassAttribute
    Inherits Attribute

    Private _PrefClassVersion As String
    Public Property PrefClassVersion() As String
        Get
            Return _PrefClassVersion
        End Get
        Set(ByVal Value As String)
            _PrefClassVersion = Value
        End Set
    End Property

    Public Sub New(ByVal sPrefClassVersion As String)
        _PrefClassVersion = sPrefClassVersion
    End Sub

End Class
