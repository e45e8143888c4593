' Holds only shared enums: the record region and the search mode, whose SucheErsetzen value is the
' quick-search default.
Imports Act.Shared.Diagnostics
Imports Act.Shared.Config
Imports Act.Shared.Utilities
Imports Microsoft.VisualBasic.CompilerServices

Namespace OldConfig


    Public MustInherit Class clPlugin

        Public Enum enmRegion
            Contact = 0
            Group = 1
            Company = 2
        End Enum

        Public Enum enmACTSuchModus
            SucheErsetzen = 0
            SucheHinzufügen = 1
            SucheEingrenzen = 2
        End Enum

    End Class

End Namespace
