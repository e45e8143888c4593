Imports Act.UI
Imports Acts = Act.Shared
Imports Act.Shared.Diagnostics
Imports DalraRel.SybeVel6.Plugin.ActPlus
Imports DalraRel.SybeVel6.Plugin.Helpers
Imports DalraRel.SybeVel6.Plugin.MenuItems
Imports MyEventHandlers = DalraRel.SybeVel6.Plugin.EventHandlers
Imports MyForms = DalraRel.SybeVel6.Plugin.Forms
Imports ActView = Act.UI.Calendar.Views
Imports OppView = Act.UI.Opportunities.Views
Imports ActivityView = Act.UI.Activities.Views


Namespace ActPlus
	Partial Public Class ActPlusClass
		Implements IPlugin, IHasErrorManager
#Region "Members"

#End Region

	End Class
End Namespace
