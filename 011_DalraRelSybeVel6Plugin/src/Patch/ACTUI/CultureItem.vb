Namespace Patch.ACTUI
    ''' <summary>
    ''' A culture as an entry of a combo box: shows the display name and the culture name.
    ''' </summary>
    Public Class CultureItem
        Public Sub New(ByVal oCulture As Globalization.CultureInfo)
            Culture = oCulture
        End Sub

        Public ReadOnly Property Culture As Globalization.CultureInfo

        Public Overrides Function ToString() As String
            Return String.Format("{0} [{1}]", Culture.DisplayName, Culture.Name)
        End Function
    End Class
End Namespace
