' Serializable settings with a custom-port flag, off by default, and port 50300.
Namespace OldConfig.ACTRemote
    <Serializable()> _
    Public Class clConfigACTRemote
        Public bCustomPort As Boolean = False
        Public lCustomPort As Integer = 50300
    End Class
End Namespace
