' Declares activation and deactivation calls plus a read-only registration object.
Imports DalraRel.SybeVel4.Plugin.Remote

Public Interface ISybeVel4Manager

    Sub activate()
    Sub deactivate()

    ReadOnly Property oRegistration() As Remote.Registration
End Interface
