' Declares the state of a plugin class for the Act framework that implements IPlugin and
' IHasErrorManager. It holds an error manager, a SybeVel5Manager, a preference path and preference
' manager, a role manager, an activation flag and many context menu items. The menu items come in
' two parallel sets, GotoSplitter1 and LinkToSplitter1. Each set has one entry per view: the
' opportunity list, the task view and the calendar, plus the history, notes, opportunity and
' activities lists of contacts, groups and companies, and the history, notes and activities lists
' of opportunities.
Imports Act.Framework
imports Act.Shared
imports Act.Shared.Enumerations
imports Act.Shared.Utilities
imports Act.UI
imports Act.UI.Activities.Views
imports Act.UI.Calendar.Views
imports Act.UI.Widgets
imports Act.UI.Opportunities.Views
Imports Act.Shared.Windows.Forms
Imports topis.PreferenceDesign
Imports System.Drawing
Imports System.Windows.Forms
Imports Act.Shared.Collections

Imports DalraRel.SybeVel5.Plugin.Shared
Imports DalraRel.ACTRemote.Remote
Imports DalraRel.SybeVel5.Plugin.MenuItems
Imports DalraRel.SybeVel5.Plugin.Views.Activities

Namespace ActPlus
	<PrefClass("1.0")>
	Partial Public Class ActPlusClass
		Implements IPlugin, IHasErrorManager

#Region "Member"

#Region "Act-Reference"

		''' <summary>
		''' Like every reference field here, it is Nothing until assigned.
		''' </summary>
		Private oErrorManager As IErrorManager
		Private oActOpt As SybeVel5Manager

#End Region

#Region "Preferences"

		''' <summary>
		''' As a Const, this path is one fixed value shared by every use in the class.
		''' </summary>
		Private Const PrefPath_ActPlus As String = "DalraRel/SybeVel/ActPlus"

		Private oPrefManager As PrefManagerDB

#End Region

#Region "Role"

		Private oRoleManager As RoleManager

#End Region

#Region "Actions"

		''' <summary>
		''' A VB Boolean field starts as False.
		''' </summary>
		Private bActivated As Boolean

		''' <summary>
		''' The GotoSplitter1 set has eighteen fields, one per view.
		''' </summary>
		Private ctxOpportunityList_GotoSplitter1 As ActContextMenuItem

		Private ctxTaskView_GotoSplitter1 As ActContextMenuItem

		Private ctxCalendar_GotoSplitter1 As ActContextMenuItem

		Private ctxContactHistory_GotoSplitter1 As ActContextMenuItem
		Private ctxContactNotes_GotoSplitter1 As ActContextMenuItem

		Private ctxContactOpportunity_GotoSplitter1 As ActContextMenuItem
		Private ctxContactActivities_GotoSplitter1 As ActContextMenuItem

		Private ctxGroupHistory_GotoSplitter1 As ActContextMenuItem
		Private ctxGroupNotes_GotoSplitter1 As ActContextMenuItem
		Private ctxGroupOpportunity_GotoSplitter1 As ActContextMenuItem
		Private ctxGroupActivities_GotoSplitter1 As ActContextMenuItem

		Private ctxCompanyHistory_GotoSplitter1 As ActContextMenuItem

		Private ctxCompanyNotes_GotoSplitter1 As ActContextMenuItem

		Private ctxCompanyOpportunity_GotoSplitter1 As ActContextMenuItem
		Private ctxCompanyActivities_GotoSplitter1 As ActContextMenuItem

		Private ctxOpportunityHistory_GotoSplitter1 As ActContextMenuItem

		Private ctxOpportunityNotes_GotoSplitter1 As ActContextMenuItem

		Private ctxOpportunityActivities_GotoSplitter1 As ActContextMenuItem

		''' <summary>
		''' The LinkToSplitter1 set matches the GotoSplitter1 set one for one over the same eighteen
		''' views, so a view added to one set needs a field in the other too.
		''' </summary>
		Private ctxOpportunityList_LinkToSplitter1 As ActContextMenuItem

		Private ctxTaskView_LinkToSplitter1 As ActContextMenuItem

		Private ctxCalendar_LinkToSplitter1 As ActContextMenuItem

		Private ctxContactHistory_LinkToSplitter1 As ActContextMenuItem

		Private ctxContactNotes_LinkToSplitter1 As ActContextMenuItem

		Private ctxContactOpportunity_LinkToSplitter1 As ActContextMenuItem

		Private ctxContactActivities_LinkToSplitter1 As ActContextMenuItem

		Private ctxGroupHistory_LinkToSplitter1 As ActContextMenuItem

		Private ctxGroupNotes_LinkToSplitter1 As ActContextMenuItem

		Private ctxGroupOpportunity_LinkToSplitter1 As ActContextMenuItem

		Private ctxGroupActivities_LinkToSplitter1 As ActContextMenuItem

		Private ctxCompanyHistory_LinkToSplitter1 As ActContextMenuItem

		Private ctxCompanyNotes_LinkToSplitter1 As ActContextMenuItem

		Private ctxCompanyOpportunity_LinkToSplitter1 As ActContextMenuItem

		Private ctxCompanyActivities_LinkToSplitter1 As ActContextMenuItem

		Private ctxOpportunityHistory_LinkToSplitter1 As ActContextMenuItem

		Private ctxOpportunityNotes_LinkToSplitter1 As ActContextMenuItem

		Private ctxOpportunityActivities_LinkToSplitter1 As ActContextMenuItem


#End Region

#End Region

	End Class
End Namespace
