' Holds, for one part of the partial plugin class, the context-menu item fields whose names pair a
' contact or group view with the current record they link to. The Calendar views namespace is
' imported only when ACT_VERSION is 2008. The fields are WithEvents, so any Handles-clause handler
' in the class is attached when a field is assigned and detached when it is replaced or set to
' Nothing.
#Region " Imports "

Imports System.Design
Imports System.Windows.Forms

Imports Act.Framework
Imports Act.Framework.Opportunities
Imports Act.Shared.Config
Imports Act.Shared.Utilities
Imports Act.UI
Imports Act.UI.Activities.Views
Imports Act.UI.Widgets
Imports Act.UI.Core
Imports Act.UI.Opportunities.Views

#If ACT_VERSION = 2008 Then
Imports Act.UI.Calendar.Views
#End If

Imports DalraRel.SybeVel6.Plugin.MenuItems
Imports DalraRel.SybeVel6.Plugin.Preferences
Imports DalraRel.SybeVel6.Plugin.Settings
Imports DalraRel.SybeVel6.Plugin.Query
Imports DalraRel.SybeVel6.Plugin.Utilities
Imports DalraRel.ACTRemote.IECom
Imports DalraRel.ACTRemote.Remote
Imports DalraRel.NetScript.VBNetEngine
Imports Act.Shared.Collections
Imports DalraRel.SybeVel6.Plugin.Jobs

Imports DalraRel.SybeVel6.Plugin.Settings.ActPlus
Imports System.Windows.Forms.Form

#End Region

Namespace ActPlus

    Partial Public Class ActPlusClass
        Implements IPlugin, IHasErrorManager

        ''' <summary>
        ''' Contact notes get only company and opportunity links here, not contact or group ones.
        ''' </summary>
        Private WithEvents ctxContactNotes_LinkToCurrentCompany As ActContextMenuItem
        Private WithEvents ctxContactNotes_LinkToCurrentOpportunity As ActContextMenuItem

        ''' <summary>
        ''' Contact opportunities get contact, group and company links but no opportunity link.
        ''' </summary>
        Private WithEvents ctxContactOpportunity_LinkToCurrentContact As ActContextMenuItem
        Private WithEvents ctxContactOpportunity_LinkToCurrentGroup As ActContextMenuItem
        Private WithEvents ctxContactOpportunity_LinkToCurrentCompany As ActContextMenuItem

        ''' <summary>
        ''' Contact activities carry all four link targets.
        ''' </summary>
        Private WithEvents ctxContactActivities_LinkToCurrentContact As ActContextMenuItem
        Private WithEvents ctxContactActivities_LinkToCurrentGroup As ActContextMenuItem
        Private WithEvents ctxContactActivities_LinkToCurrentCompany As ActContextMenuItem
        Private WithEvents ctxContactActivities_LinkToCurrentOpportunity As ActContextMenuItem

        ''' <summary>
        ''' Group history carries all four link targets.
        ''' </summary>
        Private WithEvents ctxGroupHistory_LinkToCurrentContact As ActContextMenuItem
        Private WithEvents ctxGroupHistory_LinkToCurrentGroup As ActContextMenuItem
        Private WithEvents ctxGroupHistory_LinkToCurrentCompany As ActContextMenuItem
        Private WithEvents ctxGroupHistory_LinkToCurrentOpportunity As ActContextMenuItem

        ''' <summary>
        ''' Group notes carry all four link targets.
        ''' </summary>
        Private WithEvents ctxGroupNotes_LinkToCurrentContact As ActContextMenuItem
        Private WithEvents ctxGroupNotes_LinkToCurrentGroup As ActContextMenuItem
        Private WithEvents ctxGroupNotes_LinkToCurrentCompany As ActContextMenuItem
        Private WithEvents ctxGroupNotes_LinkToCurrentOpportunity As ActContextMenuItem

    End Class

End Namespace
