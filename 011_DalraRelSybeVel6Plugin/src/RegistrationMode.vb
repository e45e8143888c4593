''' <summary>
''' Registration modes
''' </summary>
Public Enum RegistrationMode
    ''' <summary>
    ''' Blocked is zero, so an unset RegistrationMode value defaults to Blocked.
    ''' </summary>
    Blocked = 0
    Demo = 1
    Standard = 2
    Company = 3
End Enum
