' Lists arbitrary objects in a list box and shows the properties of the selected one in a property
' grid. SetObjects wraps each passed object in a ListItem so the list box has a readable label,
' then selects the first entry. That selection raises SelectedIndexChanged, which fills the grid.
Imports DalraRel.SybeVel6.Plugin.ActGlobal
Public Class FormShowObjects
    ''' <summary>
    ''' Enthält Listenelemente des Inhalts.
    ''' </summary>
    ''' <remarks></remarks>
    Private Class ListItem
        Private m_oObject As Object = Nothing
        Public Property TheObject() As Object
            Get
                Return m_oObject
            End Get
            Set(ByVal value As Object)
                m_oObject = value
            End Set
        End Property
        ''' <summary>
        ''' The label is "Nothing" for a null object, the type name when the object's own text is
        ''' empty, and otherwise the object's own text.
        ''' </summary>
        Public Overrides Function ToString() As String
            If m_oObject Is Nothing Then
                Return "Nothing"
            End If
            If String.IsNullOrEmpty(m_oObject.ToString) Then
                Return m_oObject.GetType.ToString
            Else
                Return m_oObject.ToString
            End If
        End Function
        Public Sub New()
        End Sub
        Public Sub New(ByVal oObject As Object)
            Me.New()
            m_oObject = oObject
        End Sub
    End Class ' Listelement in Listbox
    ''' <summary>
    ''' Übergabe der Objekte, die sichtbar gemacht werden sollen.
    ''' </summary>
    ''' <param name="Objects"></param>
    ''' <remarks></remarks>
    Public Sub SetObjects(ByVal ParamArray Objects() As Object)
        Dim oItem As ListItem
        ListBoxObjects.Items.Clear()
        ' A null argument still gets an entry, labelled "Nothing". With no arguments the list
        ' stays empty and the grid is not updated.
        For Each oObj As Object In Objects
            oItem = New ListItem(oObj)
            ListBoxObjects.Items.Add(oItem)
        Next
        ' Setting index 0 fires the handler below, so the grid shows the first object at once.
        If ListBoxObjects.Items.Count > 0 Then
            ListBoxObjects.SelectedIndex = 0
        End If
    End Sub
    Private Sub ListBoxObjects_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBoxObjects.SelectedIndexChanged
        ' SelectedItem is Nothing while the list is being cleared, so the grid is left as it was.
        If ListBoxObjects.SelectedItem Is Nothing Then
            Exit Sub
        End If
        PropertyGrid.SelectedObject = CType(ListBoxObjects.SelectedItem, ListItem).TheObject
    End Sub
End Class
