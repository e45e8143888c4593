' Declares private fields of the partial ActPlusClass, each holding an ActContextMenuItem, named
' in sets for group and company views. Every field is declared WithEvents, so a method with a
' Handles clause on a field is attached to the object the field holds and moves with it when the
' field is reassigned. Each field is Nothing until something assigns it.
Imports System.Runtime.Remoting
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Windows.Forms.Form
Imports Act.Shared.Utilities
Imports Act.Shared.Widgets
Imports Act.Shared
Imports Act.Shared.Collections
Imports Act.Framework
Imports Act.Framework.Framework
Imports Act.Framework.Content
Imports Act.Framework.ThreadContextInfo
Imports Act.Framework.Statics
Imports Act.Framework.Actions
Imports Act.Framework.AccessRights
Imports Act.Framework.Calculations
Imports Act.UI
Imports Act.UI.Calendar
Imports Act.UI.Components.Remoting
Imports Act.UI.Core
Imports Act.UI.Components
Imports Act.Shared.Config
Imports Act.Shared.Diagnostics
Imports DalraRel.SybeVel5.Plugin.MenuItems
Imports DalraRel.SybeVel5.Plugin.Actions
Imports DalraRel.Utilities
Imports Act.UI.Utils
Imports Act.Shared.Cache
Imports Act.UI.UiCommands
Imports DalraRel.Inspectors
Imports DalraRel.Controls
Imports Act.UI.Controls
Imports DalraRel.SybeVel5.Plugin.Adapter
Imports System.Web.HttpUtility
Imports Act.UI.Parameter
Imports DalraRel.SybeVel5.Plugin.MenuItems.Contact
Imports DalraRel.SybeVel5.Data
Imports DalraRel.SybeVel5.Plugin.MenuItems.Group
Imports DalraRel.SybeVel5.Forms
Imports Act.UI.Activities.Views
Imports Act.UI.Components.ContactList
Imports Act.UI.Opportunities.Views
Imports Act.UI.Components.ContactList.Grid
Imports Act.UI.Activities.Views.Forms.EditForms
Imports Act.UI.Components.ActivityEmail
Imports Act.UI.Relationships
Imports Act.UI.Relationships.Views
Imports Act.UI.Widgets
Imports Act.UI.Opportunities
Imports Act.Framework.Tracking
Imports DalraRel.SybeVel5.Plugin.Win32
Imports MSReg4Lib

Namespace ActPlus

    Partial Class ActPlusClass


#Region " Entries "

        ''' <summary>
        ''' Group-opportunity and group-activities items are separate fields; Private visibility
        ''' means only ActPlusClass, across all its partial declarations, can assign them.
        ''' </summary>
        Private WithEvents ctxGroupOpportunity_GotoGroup As ActContextMenuItem
        Private WithEvents ctxGroupOpportunity_GotoCompany As ActContextMenuItem
        Private WithEvents ctxGroupActivities_GotoContact As ActContextMenuItem
        Private WithEvents ctxGroupActivities_GotoGroup As ActContextMenuItem
        Private WithEvents ctxGroupActivities_GotoCompany As ActContextMenuItem
        Private WithEvents ctxGroupActivities_GotoOpportunity As ActContextMenuItem

        ''' <summary>
        ''' The company-history set declares four targets: contact, group, company and opportunity.
        ''' </summary>
        Private WithEvents ctxCompanyHistory_GotoContact As ActContextMenuItem
        Private WithEvents ctxCompanyHistory_GotoGroup As ActContextMenuItem
        Private WithEvents ctxCompanyHistory_GotoCompany As ActContextMenuItem
        Private WithEvents ctxCompanyHistory_GotoOpportunity As ActContextMenuItem

        ''' <summary>
        ''' Reading any of these before assignment yields Nothing, so code that runs before they are
        ''' set must check for Nothing before using them.
        ''' </summary>
        Private WithEvents ctxCompanyNotes_GotoContact As ActContextMenuItem
        Private WithEvents ctxCompanyNotes_GotoGroup As ActContextMenuItem
        Private WithEvents ctxCompanyNotes_GotoCompany As ActContextMenuItem
        Private WithEvents ctxCompanyNotes_GotoOpportunity As ActContextMenuItem

        ''' <summary>
        ''' This set declares only three targets and has no opportunity item, unlike the history and
        ''' notes sets.
        ''' </summary>
        Private WithEvents ctxCompanyOpportunity_GotoContact As ActContextMenuItem
        Private WithEvents ctxCompanyOpportunity_GotoGroup As ActContextMenuItem
        Private WithEvents ctxCompanyOpportunity_GotoCompany As ActContextMenuItem

        ''' <summary>
        ''' Only one item is declared for company activities; assigning Nothing detaches any
        ''' Handles-wired methods from the previous object.
        ''' </summary>
        Private WithEvents ctxCompanyActivities_GotoContact As ActContextMenuItem


#End Region

    End Class

End Namespace
