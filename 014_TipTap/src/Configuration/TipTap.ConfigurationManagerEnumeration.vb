' Integer codes naming configuration tabs and data-source kinds; Run searches only ACT sources.
Namespace Configuration
Public Enum ConfigurationTab As Integer
    TAPI = 0
    Form = 1
    PopUp = 2
    SearchCache = 3
    ACTRemote = 4
End Enum

Public Enum TipTapDataSourceType As Integer
    Unknown = 0
    Internal = 1
    ACT = 2
End Enum
End Namespace
