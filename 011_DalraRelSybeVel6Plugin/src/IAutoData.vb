''' <summary>
''' Interface definition for auto data options
''' </summary>
Public Interface IAutoData
    ''' <summary>
    ''' All members are read-only, so implementers fix name, region and button.
    ''' </summary>
    ReadOnly Property AutoDataName() As String
    ReadOnly Property ActRegion() As ActGlobal.ActRegion
    ReadOnly Property Button() As System.Windows.Forms.Button

End Interface
