Namespace Fields
    ''' <summary>
    ''' The fields of a region named by a list of field names; names that are not found are left out.
    ''' </summary>
    Public Class ActFieldArray
        Private ReadOnly _Items As New List(Of ActField)

        Public Sub New(ByVal oFramework As Act.Framework.ActFramework, ByVal oActRegion As ActGlobal.ActRegion, ByVal sFieldNames() As String)
            If sFieldNames Is Nothing Then Return
            For Each sName As String In sFieldNames
                If String.IsNullOrEmpty(sName) Then Continue For
                Dim oField As New ActField(oFramework)
                oField.loadFieldByName(oActRegion, sName)
                If oField.Descriptor IsNot Nothing Then _Items.Add(oField)
            Next
        End Sub

        Public ReadOnly Property Items() As ActField()
            Get
                Return _Items.ToArray()
            End Get
        End Property
    End Class
End Namespace
