' Holds context menu item fields for the contact and group views of this partial plugin class.
' Each field is declared WithEvents, so its events reach any method of the class whose Handles
' clause names that field. Each field stays Nothing until an item is assigned to it.
Imports Act.Framework
Imports Act.Framework.Extensions
Imports Act.Framework.QuickFind
Imports Act.Framework.UI
Imports Act.Framework.UI.Controls
Imports Act.Shared.Utilities
Imports DalraRel.SybeVel5.Plugin.MenuItems


Namespace ActPlus


    Partial Public Class ActPlusClass
        Implements IPlugin, IHasErrorManager

#Region "member variables contextMenus contact -> opportunity"

        ''' <summary>
        ''' This menu has only group and company variants, unlike the four-variant sets below.
        ''' </summary>
        Private WithEvents ctxContactOpportunity_LinkToCurrentGroup As ActContextMenuItem
        Private WithEvents ctxContactOpportunity_LinkToCurrentCompany As ActContextMenuItem

#End Region

#Region "member variables contextMenus contact -> activities"

        ''' <summary>
        ''' Assigning a new item to a WithEvents field detaches the Handles-bound methods from the
        ''' old item and attaches them to the new one. No manual RemoveHandler is needed when
        ''' swapping items.
        ''' </summary>
        Private WithEvents ctxContactActivities_LinkToCurrentContact As ActContextMenuItem
        Private WithEvents ctxContactActivities_LinkToCurrentGroup As ActContextMenuItem
        Private WithEvents ctxContactActivities_LinkToCurrentCompany As ActContextMenuItem
        Private WithEvents ctxContactActivities_LinkToCurrentOpportunity As ActContextMenuItem

#End Region

#Region "member variables contextMenus group -> history"

        Private WithEvents ctxGroupHistory_LinkToCurrentContact As ActContextMenuItem
        Private WithEvents ctxGroupHistory_LinkToCurrentGroup As ActContextMenuItem
        Private WithEvents ctxGroupHistory_LinkToCurrentCompany As ActContextMenuItem
        Private WithEvents ctxGroupHistory_LinkToCurrentOpportunity As ActContextMenuItem

#End Region

#Region "member variables contextMenus group -> notes"

        Private WithEvents ctxGroupNotes_LinkToCurrentContact As ActContextMenuItem
        Private WithEvents ctxGroupNotes_LinkToCurrentGroup As ActContextMenuItem
        Private WithEvents ctxGroupNotes_LinkToCurrentCompany As ActContextMenuItem
        Private WithEvents ctxGroupNotes_LinkToCurrentOpportunity As ActContextMenuItem

#End Region

#Region "member variables contextMenus group -> opportunity"

        ''' <summary>
        ''' This menu has three variants (contact, group and company) and no opportunity entry.
        ''' </summary>
        Private WithEvents ctxGroupOpportunity_LinkToCurrentContact As ActContextMenuItem
        Private WithEvents ctxGroupOpportunity_LinkToCurrentGroup As ActContextMenuItem
        Private WithEvents ctxGroupOpportunity_LinkToCurrentCompany As ActContextMenuItem

#End Region

    End Class

End Namespace
