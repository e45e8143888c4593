''' <summary>
''' General plugin interface
''' </summary>
Public Interface IPlugin

    Sub activate()
    Sub deactivate()
    ''' <summary>
    ''' Restart is its own member, not declared as deactivate followed by activate.
    ''' </summary>
    Sub reactivate()

End Interface
