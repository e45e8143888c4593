Imports System.Windows.Forms

''' <summary>
''' Interface to access the status window
''' </summary>
Public Interface IStatus

    Property Label1() As Label
    Property GroupBox() As GroupBox
    Property ProgressBar() As ProgressBar
    ''' <summary>
    ''' Cancel is a settable flag rather than an event, so long work must poll it.
    ''' </summary>
    Property Cancel() As Boolean

    Sub closeForm()

End Interface
