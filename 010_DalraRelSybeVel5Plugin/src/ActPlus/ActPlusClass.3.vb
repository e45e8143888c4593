' Declares, for this part of the partial class, fields that each hold one ActContextMenuItem,
' grouped into regions by the view and tab in their names. Every field is WithEvents, so a class
' method whose Handles clause names a field is bound to whatever item that field holds at the
' time. Reassigning the field moves the binding, and setting it to Nothing removes it. A field
' stays Nothing, and no handler runs, until an item is assigned.
Imports Act.Plugin.FrameWork
Imports Act.Framework.Objects
Imports Act.UI
Imports Act.UI.Core
Imports Act.Shared.Collections.Generic
Imports Act.UI.Calendar
Imports Act.UI.Calendar.Views
Imports Act.UI.Contacts.Views
Imports Act.UI.Contacts
Imports Act.Framework
Imports Act.Framework.Extensions
Imports DalraRel.GroupHistory
Imports Act.UI.Widgets
Imports act.Framework.Constants
Imports DalraRel.SybeVel5.Plugin.MenuItems
Imports DalraRel.SybeVel5.Plugin.EventSinks

Namespace ActPlus
Partial Public Class ActPlusClass


#Region " Context Menu Objects - placed here for easier navigation "

#Region " Contacts - Notes "
    ''' <summary>
    ''' Private fields are visible to every part of the partial class, so the code that creates and
    ''' assigns these items may sit in any of its files.
    ''' </summary>
    Private WithEvents ctxContactNotes_GotoCompany As ActContextMenuItem
    Private WithEvents ctxContactNotes_GotoOpportunity As ActContextMenuItem
#End Region ' Contacts - Notes

#Region " Contacts - Opportunities "

    Private WithEvents ctxContactOpportunity_GotoContact As ActContextMenuItem
    Private WithEvents ctxContactOpportunity_GotoGroup As ActContextMenuItem
    Private WithEvents ctxContactOpportunity_GotoCompany As ActContextMenuItem

#End Region ' Contacts - Opportunities

#Region " Contacts - Activities "

    Private WithEvents ctxContactActivities_GotoContact As ActContextMenuItem
    Private WithEvents ctxContactActivities_GotoGroup As ActContextMenuItem
    Private WithEvents ctxContactActivities_GotoCompany As ActContextMenuItem
    Private WithEvents ctxContactActivities_GotoOpportunity As ActContextMenuItem

#End Region ' Contacts - Activities

#Region " Groups - History "

    ''' <summary>
    ''' The names differ only by prefix, so a Handles clause must name the exact field to bind to
    ''' the intended item.
    ''' </summary>
    Private WithEvents ctxGroupHistory_GotoContact As ActContextMenuItem
    Private WithEvents ctxGroupHistory_GotoGroup As ActContextMenuItem
    Private WithEvents ctxGroupHistory_GotoCompany As ActContextMenuItem
    Private WithEvents ctxGroupHistory_GotoOpportunity As ActContextMenuItem

#End Region ' Groups - History

#Region " Groups - Notes "

    Private WithEvents ctxGroupNotes_GotoContact As ActContextMenuItem
    Private WithEvents ctxGroupNotes_GotoGroup As ActContextMenuItem
    Private WithEvents ctxGroupNotes_GotoCompany As ActContextMenuItem
    Private WithEvents ctxGroupNotes_GotoOpportunity As ActContextMenuItem

#End Region ' Groups - Notes

#Region " Groups - Opportunities "

    Private WithEvents ctxGroupOpportunity_GotoContact As ActContextMenuItem
#End Region ' Groups - Opportunities

#End Region 'Context Menu Objects - placed here for easier navigation

End Class
End Namespace
