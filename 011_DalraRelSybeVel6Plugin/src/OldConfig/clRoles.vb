' Lists user roles. Their implicit values 0 to 4 are stored in changeRole.
Namespace OldConfig

    Public Class clRoles


        Public Enum enmRoles
            Administrator
            Manager
            Standard
            Restricted
            Browse
        End Enum

    End Class

End Namespace
