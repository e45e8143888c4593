''' <summary>
''' Holds the SybeVel plug-in object that the control and its editor forms found in the host's
''' PluginManager; they take the host application from it.
''' </summary>
Public Class WrapperACTOpt
    Public ACTOpt As SybeVel6.Plugin.SybeVelManager
End Class
