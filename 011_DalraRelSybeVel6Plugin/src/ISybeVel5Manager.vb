''' <summary>
''' Interface to access some properties of the SybeVel Manager
''' </summary>
Public Interface ISybeVel5Manager
    ''' <summary>
    ''' Exposes the manager's registration read-only, so callers cannot replace it.
    ''' </summary>
    ReadOnly Property oRegistration() As Registration
    Sub activate()
    Sub deactivate()
End Interface
