' Declares the context menu items this class keeps, grouped by the view they belong to: company
' activities, opportunity history, opportunity notes, opportunity activities and the opportunity
' list. Each field is declared WithEvents, so methods of this class can bind to an item's events
' with Handles clauses. Assigning a new item to a field moves those bindings onto it, and setting
' a field to Nothing detaches them.
Imports Act.Shared
Imports Act.Shared.Utilities

Imports Act.UI.Core
Imports Act.Shared.Windows.Forms

Imports Act.Framework

Imports DalraRel.SybeVel5.Plugin.MenuItems


Namespace ActPlus
    Partial Public Class ActPlusClass

        ''' <summary>
        ''' The company activities set has three items and no contact target, while each opportunity
        ''' set below has four.
        ''' </summary>
        Private WithEvents ctxCompanyActivities_GotoGroup As ActContextMenuItem
        Private WithEvents ctxCompanyActivities_GotoCompany As ActContextMenuItem
        Private WithEvents ctxCompanyActivities_GotoOpportunity As ActContextMenuItem

        Private WithEvents ctxOpportunityHistory_GotoContact As ActContextMenuItem
        Private WithEvents ctxOpportunityHistory_GotoGroup As ActContextMenuItem
        Private WithEvents ctxOpportunityHistory_GotoCompany As ActContextMenuItem
        Private WithEvents ctxOpportunityHistory_GotoOpportunity As ActContextMenuItem

        Private WithEvents ctxOpportunityNotes_GotoContact As ActContextMenuItem
        Private WithEvents ctxOpportunityNotes_GotoGroup As ActContextMenuItem
        Private WithEvents ctxOpportunityNotes_GotoCompany As ActContextMenuItem
        Private WithEvents ctxOpportunityNotes_GotoOpportunity As ActContextMenuItem

        Private WithEvents ctxOpportunityActivities_GotoContact As ActContextMenuItem
        Private WithEvents ctxOpportunityActivities_GotoGroup As ActContextMenuItem
        Private WithEvents ctxOpportunityActivities_GotoCompany As ActContextMenuItem
        Private WithEvents ctxOpportunityActivities_GotoOpportunity As ActContextMenuItem

        ''' <summary>
        ''' Unlike the Goto items, this set holds Link items for the current contact, group or
        ''' company.
        ''' </summary>
        Private WithEvents ctxOpportunityList_LinkToCurrentContact As ActContextMenuItem
        Private WithEvents ctxOpportunityList_LinkToCurrentGroup As ActContextMenuItem
        Private WithEvents ctxOpportunityList_LinkToCurrentCompany As ActContextMenuItem

    End Class
End Namespace
