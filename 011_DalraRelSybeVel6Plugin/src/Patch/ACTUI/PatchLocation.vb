Namespace Patch.ACTUI

    ''' <summary>
    ''' Location of ACTUI.incl
    ''' </summary>
    Public Enum PatchLocation
        ''' <summary>
        ''' No explicit values, so FileAllUsers is 0 and the default.
        ''' </summary>
        FileAllUsers
        FileDatabaseTemplates
    End Enum

End Namespace
