''' <summary>
''' Pairs a display text with a value for list controls; ToString returns Text, so only the text is
''' shown.
''' </summary>
Public Class ComboItem
    Public Text As String
    Public Value As String
    Public Sub New(ByVal sText As String, ByVal sValue As String)
        Me.Text = sText
        Me.Value = sValue
    End Sub
    Public Overrides Function ToString() As String
        Return Me.Text
    End Function
End Class
