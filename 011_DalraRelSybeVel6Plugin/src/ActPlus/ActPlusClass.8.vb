Imports System.Timers

Imports MSReg4Lib

Imports DalraRel.SybeVel6.Plugin.MenuItems
Imports DalraRel.ACTRemote.Remote
Imports DalraRel.NetScript.VBNetEditor

Namespace ActPlus
    
    Partial Public Class ActPlusClass
        Implements IHasErrorManager
        Implements IPlugin
    
    End Class

End Namespace
