''' <summary>
''' Interface of every class that keeps its errors in an IErrorManager
''' </summary>
Public Interface IHasErrorManager
    ReadOnly Property ErrorManager() As IErrorManager
End Interface
