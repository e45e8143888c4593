Option Explicit On
Option Strict On

Namespace Entity
'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")> _
Friend Class ResEntity

	Private Shared resourceMan As Global.System.Resources.ResourceManager

	Private Shared resourceCulture As Global.System.Globalization.CultureInfo

	Friend Sub New()
	End Sub

	'''<summary>
	'''  Returns the cached ResourceManager instance used by this class.
	'''</summary>
	<Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
	Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager

		Get

			If Object.ReferenceEquals(resourceMan, Nothing) Then
				Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("DalraRel.SybeVel6.Plugin.ResEntity", GetType(ResEntity).Assembly)
				resourceMan = temp
			End If

			Return resourceMan

		End Get

	End Property

	'''<summary>
	'''  Overrides the current thread's CurrentUICulture property for all
	'''  resource lookups using this strongly typed resource class.
	'''</summary>
	<Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
	Friend Shared Property Culture() As Global.System.Globalization.CultureInfo

		Get
			Return resourceCulture
		End Get

		Set(ByVal value As Global.System.Globalization.CultureInfo)
			resourceCulture = value
		End Set

	End Property

	Friend Shared ReadOnly Property errUnableToSetupStatusWindow() As String

		Get
			Return ResourceManager.GetString("errUnableToSetupStatusWindow", resourceCulture)
		End Get

	End Property

	Friend Shared ReadOnly Property msgXContactsFound() As String

		Get
			Return ResourceManager.GetString("msgXContactsFound", resourceCulture)
		End Get

	End Property

	Friend Shared ReadOnly Property msgXOfYCompanies() As String

		Get
			Return ResourceManager.GetString("msgXOfYCompanies", resourceCulture)
		End Get

	End Property

	Friend Shared ReadOnly Property msgXOfYContacts() As String

		Get
			Return ResourceManager.GetString("msgXOfYContacts", resourceCulture)
		End Get

	End Property

	Friend Shared ReadOnly Property msgXOfYGroups() As String

		Get
			Return ResourceManager.GetString("msgXOfYGroups", resourceCulture)
		End Get

	End Property

	Friend Shared ReadOnly Property msgXOfYOpportunities() As String

		Get
			Return ResourceManager.GetString("msgXOfYOpportunities", resourceCulture)
		End Get

	End Property

	Friend Shared ReadOnly Property NotPhysicalField() As String

		Get
			Return ResourceManager.GetString("NotPhysicalField", resourceCulture)
		End Get

	End Property

End Class
End Namespace
