Imports DalraRel.NetScript.VBNetEngine
Imports Act.Framework
Imports Act.UI
Imports Act.Shared
Imports System.Web.HttpUtility
Imports DalraRel.ACTRemote
Imports DalraRel.SybeVel6.Plugin.Helper
Imports DalraRel.SybeVel6.Plugin.ActPlus
Imports DalraRel.SybeVel6.Plugin.MenuItems
Imports DalraRel.NetScript.VBNetEditor

Namespace ActPlus
    Partial Public Class ActPlusClass
        Implements IPlugin, IHasErrorManager

    End Class

End Namespace
