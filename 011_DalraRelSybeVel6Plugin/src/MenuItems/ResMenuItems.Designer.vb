Namespace MenuItems
  <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
  Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"), _
  Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
  Friend Class ResMenuItems

    Private Shared resourceMan As Global.System.Resources.ResourceManager

    Private Shared resourceCulture As Global.System.Globalization.CultureInfo

    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Friend Sub New()
      MyBase.New()
    End Sub

    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
      Get
        If Object.ReferenceEquals(resourceMan, Nothing) Then
          Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("DalraRel.SybeVel6.Plugin.ResMenuItems", GetType(ResMenuItems).Assembly)
          resourceMan = temp
        End If
        Return resourceMan
      End Get
    End Property

    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
      Get
        Return resourceCulture
      End Get
      Set(ByVal value As Global.System.Globalization.CultureInfo)
        resourceCulture = value
      End Set
    End Property

    Friend Shared ReadOnly Property Connected_MenuBar() As String
      Get
        Return ResourceManager.GetString("Connected_MenuBar", resourceCulture)
      End Get
    End Property

    Friend Shared ReadOnly Property MenuContacts() As String
      Get
        Return ResourceManager.GetString("MenuContacts", resourceCulture)
      End Get
    End Property

    Friend Shared ReadOnly Property MenuEdit() As String
      Get
        Return ResourceManager.GetString("MenuEdit", resourceCulture)
      End Get
    End Property

    Friend Shared ReadOnly Property MenuFile() As String
      Get
        Return ResourceManager.GetString("MenuFile", resourceCulture)
      End Get
    End Property

    Friend Shared ReadOnly Property MenuGroups() As String
      Get
        Return ResourceManager.GetString("MenuGroups", resourceCulture)
      End Get
    End Property

    Friend Shared ReadOnly Property MenuHelp() As String
      Get
        Return ResourceManager.GetString("MenuHelp", resourceCulture)
      End Get
    End Property

    Friend Shared ReadOnly Property MenuLookup() As String
      Get
        Return ResourceManager.GetString("MenuLookup", resourceCulture)
      End Get
    End Property

    Friend Shared ReadOnly Property MenuReports() As String
      Get
        Return ResourceManager.GetString("MenuReports", resourceCulture)
      End Get
    End Property

    Friend Shared ReadOnly Property MenuSchedule() As String
      Get
        Return ResourceManager.GetString("MenuSchedule", resourceCulture)
      End Get
    End Property

    Friend Shared ReadOnly Property MenuTools() As String
      Get
        Return ResourceManager.GetString("MenuTools", resourceCulture)
      End Get
    End Property

    Friend Shared ReadOnly Property MenuView() As String
      Get
        Return ResourceManager.GetString("MenuView", resourceCulture)
      End Get
    End Property

    Friend Shared ReadOnly Property MenuWindow() As String
      Get
        Return ResourceManager.GetString("MenuWindow", resourceCulture)
      End Get
    End Property

    Friend Shared ReadOnly Property MenuWrite() As String
      Get
        Return ResourceManager.GetString("MenuWrite", resourceCulture)
      End Get
    End Property
  End Class
End Namespace
