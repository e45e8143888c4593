' The add-in class and Globals that the VSTO tools generate for a Word add-in, in their plainest form:
' Word (the VSTO run-time) creates the add-in with its factory and Application and asks it for its ribbon.
Public NotInheritable Class AOWAddIn
    Inherits Microsoft.Office.Tools.AddInBase

    Friend ReadOnly Application As Microsoft.Office.Interop.Word.Application

    Public Sub New(ByVal factory As Microsoft.Office.Tools.Word.Factory, ByVal application As Microsoft.Office.Interop.Word.Application)
        Me.Application = application
        Globals.Factory = factory
        Globals.AOWAddIn = Me
    End Sub

    Protected Overrides Function CreateRibbonObjects() As Microsoft.Office.Tools.Ribbon.RibbonBase()
        Return New Microsoft.Office.Tools.Ribbon.RibbonBase() {New RibbonAddIns()}
    End Function

End Class

Friend NotInheritable Class Globals
    Friend Shared AOWAddIn As AOWAddIn
    Friend Shared Factory As Microsoft.Office.Tools.Word.Factory
End Class
