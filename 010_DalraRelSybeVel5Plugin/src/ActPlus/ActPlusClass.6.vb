' Declares part of the plugin class that implements IPlugin and IHasErrorManager: seventeen
' WithEvents context-menu items. The task view, calendar, contact history and contact notes each
' get four, one per link target (current contact, group, company and opportunity), while the
' contact-opportunity view gets only a current-contact item.
Imports System.Resources
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Tcp
Imports System.Windows.Forms

Imports Act.Framework
Imports Act.Shared.Windows.Forms
Imports Act.UI.Calendar.Views
Imports Act.UI.Opportunities.Views
Imports Act.UI.Activities.Views
Imports Act.UI.Forms
Imports Act.UI.Widgets
Imports Act.UI.Core.EventArgs
Imports Act.UI.Forms.XtraTree
Imports System.Drawing
Imports Act.Shared
Imports DalraRel.SybeVel5.Plugin.ActCOM
Imports DalraRel.SybeVel5.Plugin.MenuItems
Imports Act.Shared.Diagnostics
Imports Act.UI.Core.Event

Namespace ActPlus
  Partial Public Class ActPlusClass
    Implements IPlugin
    Implements IHasErrorManager

#Region "Declarations"

    ''' <summary>
    ''' Each field starts as Nothing. Because it is WithEvents, assigning an item attaches any
    ''' Handles-clause handlers, and reassigning or clearing the field detaches them from the old
    ''' item.
    ''' </summary>
    Private WithEvents ctxTaskView_LinkToCurrentContact As ActContextMenuItem

    Private WithEvents ctxTaskView_LinkToCurrentGroup As ActContextMenuItem

    Private WithEvents ctxTaskView_LinkToCurrentCompany As ActContextMenuItem

    Private WithEvents ctxTaskView_LinkToCurrentOpportunity As ActContextMenuItem

    ''' <summary>
    ''' The calendar set mirrors the task-view set, one item per link target.
    ''' </summary>
    Private WithEvents ctxCalendar_LinkToCurrentContact As ActContextMenuItem

    Private WithEvents ctxCalendar_LinkToCurrentGroup As ActContextMenuItem

    Private WithEvents ctxCalendar_LinkToCurrentCompany As ActContextMenuItem

    Private WithEvents ctxCalendar_LinkToCurrentOpportunity As ActContextMenuItem

    Private WithEvents ctxContactHistory_LinkToCurrentContact As ActContextMenuItem

    Private WithEvents ctxContactHistory_LinkToCurrentGroup As ActContextMenuItem

    Private WithEvents ctxContactHistory_LinkToCurrentCompany As ActContextMenuItem

    Private WithEvents ctxContactHistory_LinkToCurrentOpportunity As ActContextMenuItem

    Private WithEvents ctxContactNotes_LinkToCurrentContact As ActContextMenuItem

    Private WithEvents ctxContactNotes_LinkToCurrentGroup As ActContextMenuItem

    Private WithEvents ctxContactNotes_LinkToCurrentCompany As ActContextMenuItem

    Private WithEvents ctxContactNotes_LinkToCurrentOpportunity As ActContextMenuItem

    ''' <summary>
    ''' Unlike the other views, only the current-contact link exists here.
    ''' </summary>
    Private WithEvents ctxContactOpportunity_LinkToCurrentContact As ActContextMenuItem

#End Region

  End Class

End Namespace
