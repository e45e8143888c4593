<AttributeUsage(AttributeTargets.Class)> Public Class PrefClassAttribute
    Inherits Attribute

#Region "Public Methods"
    ''' <summary>
    ''' Gibt die PrefClass Version zurück
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property PrefClassVersion As String
    ' The constructor is called when the attribute is set.
    Public Sub New(ByVal sPrefClassVersion As String)
        ' This writes the auto-property's backing field. The value, e.g. "1.0" on
        ' MenuItemUmkreisSuche, is read back through PrefClassVersion.
        Me._PrefClassVersion = sPrefClassVersion
    End Sub
#End Region

End Class
