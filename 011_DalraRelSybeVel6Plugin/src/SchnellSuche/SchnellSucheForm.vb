Imports System.ComponentModel
Imports Act.UI.Widgets
Imports Act.UI.Widgets.TextBoxLabel
Imports Act.Framework
Imports Act.Framework.BehaviorFramework
Imports Act.Shared
Namespace SchnellSuche
''' <summary>
''' Enter and Escape close it through the OK and Cancel buttons.
''' </summary>
Public Class SchnellSucheForm

    ''' <summary>
    ''' Must follow InitializeComponent so the controls exist when the form is passed on.
    ''' </summary>
    Public Sub New()

        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        MSGlobal.InsertDisplayName(MSGlobal.enmModule.SchnellSuche, Me)
    End Sub


End Class
End Namespace
