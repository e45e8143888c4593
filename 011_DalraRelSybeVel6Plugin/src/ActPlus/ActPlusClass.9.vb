Imports System.ComponentModel.Design
Imports System.Resources
Imports System.Web

Imports Act.Shared.Windows.Forms
Imports Act.Framework
Imports Act.UI
Imports Act.Shared.Config
Imports Act.Shared.Collections
Imports Act.Shared.Utilities
Imports Act.UI.Widgets
Imports Act.UI.Core
Imports Act.Shared.Diagnostics

Imports DalraRel.SybeVel6.Plugin.Controls
Imports DalraRel.SybeVel6.Plugin.MenuItems
Imports DalraRel.SybeVel6.Plugin.Exceptions
Imports DalraRel.SybeVel6.Plugin.Remote
Imports DalraRel.NetScript.VBNetEditor
Imports ActSecurity = Act.Framework.Security
Imports DalraRel.NetScript.VBNetEngine
Imports Act.Shared

Imports RemUtil = DalraRel.ACTRemote.Remote

Namespace ActPlus
Partial Public Class ActPlusClass
    Implements IPlugin, IHasErrorManager

End Class
End Namespace
