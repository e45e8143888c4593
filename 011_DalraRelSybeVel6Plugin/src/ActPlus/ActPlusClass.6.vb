Option Strict Off
Option Explicit On

Imports Act.Framework
Imports Act.Shared.Config
Imports Act.Shared.Collections
Imports Act.Shared.Diagnostics
Imports Act.Shared.Utilities
Imports Act.Shared.Windows.Forms
Imports Act.UI
Imports Act.UI.Calendar.Views
Imports Act.UI.Activities.Views
Imports Act.UI.Opportunities.Views
Imports Act.UI.Widgets

Imports DalraRel.NetScript.VBNetEngine
Imports DalraRel.SybeVel6.Plugin.MenuItems

Namespace ActPlus
    Partial Public Class ActPlusClass
        Implements IPlugin
        Implements IHasErrorManager

#Region " - My Menu -------------------------------------------"

#Region " Opportunity List "

#End Region

#Region " Activities View "

#End Region

#Region " Calendar View "

#End Region

#Region " Contact History "

#End Region

#Region " Contact Notes "

#End Region

#End Region


    End Class

End Namespace
