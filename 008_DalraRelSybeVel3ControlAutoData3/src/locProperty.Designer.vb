Option Strict On
Option Explicit On

Imports System

'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
Friend Class locProperty

    Private Shared resourceMan As Global.System.Resources.ResourceManager

    Private Shared resourceCulture As Global.System.Globalization.CultureInfo

    Friend Sub New()
        MyBase.New
    End Sub

    '''<summary>
    '''  Returns the cached ResourceManager instance used by this class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("DalraRel.SybeVel3.Control.AutoData3.locProperty", GetType(locProperty).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property

    '''<summary>
    '''  Overrides the current thread's CurrentUICulture property for all
    '''  resource lookups using this strongly typed resource class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set
            resourceCulture = value
        End Set
    End Property

    Friend Shared ReadOnly Property AutoDataFormSize() As String
        Get
            Return ResourceManager.GetString("AutoDataFormSize", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property AutoDataFormSizeD() As String
        Get
            Return ResourceManager.GetString("AutoDataFormSizeD", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property AutoDataText() As String
        Get
            Return ResourceManager.GetString("AutoDataText", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property AutoDataTextD() As String
        Get
            Return ResourceManager.GetString("AutoDataTextD", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property CatAutoDataAusgabe() As String
        Get
            Return ResourceManager.GetString("CatAutoDataAusgabe", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property CatAutoDataDarstellung() As String
        Get
            Return ResourceManager.GetString("CatAutoDataDarstellung", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property CatAutoDataEingabe() As String
        Get
            Return ResourceManager.GetString("CatAutoDataEingabe", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property CatAutoDataVerarbeitung() As String
        Get
            Return ResourceManager.GetString("CatAutoDataVerarbeitung", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property CopyToClipboard() As String
        Get
            Return ResourceManager.GetString("CopyToClipboard", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property CopyToClipboardD() As String
        Get
            Return ResourceManager.GetString("CopyToClipboardD", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property Expandable() As String
        Get
            Return ResourceManager.GetString("Expandable", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ExpandableD() As String
        Get
            Return ResourceManager.GetString("ExpandableD", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgText() As String
        Get
            Return ResourceManager.GetString("MsgText", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgTextD() As String
        Get
            Return ResourceManager.GetString("MsgTextD", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property Multiple() As String
        Get
            Return ResourceManager.GetString("Multiple", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MultipleD() As String
        Get
            Return ResourceManager.GetString("MultipleD", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property OverwriteAlways() As String
        Get
            Return ResourceManager.GetString("OverwriteAlways", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property OverwriteAlwaysD() As String
        Get
            Return ResourceManager.GetString("OverwriteAlwaysD", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property Picklist() As String
        Get
            Return ResourceManager.GetString("Picklist", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property PicklistD() As String
        Get
            Return ResourceManager.GetString("PicklistD", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property PositionMode() As String
        Get
            Return ResourceManager.GetString("PositionMode", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property PositionModeD() As String
        Get
            Return ResourceManager.GetString("PositionModeD", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property RefreshLoadedViews() As String
        Get
            Return ResourceManager.GetString("RefreshLoadedViews", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property RefreshLoadedViewsD() As String
        Get
            Return ResourceManager.GetString("RefreshLoadedViewsD", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ShowMsgBox() As String
        Get
            Return ResourceManager.GetString("ShowMsgBox", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ShowMsgBoxD() As String
        Get
            Return ResourceManager.GetString("ShowMsgBoxD", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property Source() As String
        Get
            Return ResourceManager.GetString("Source", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property SourceComment() As String
        Get
            Return ResourceManager.GetString("SourceComment", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property SourceCommentD() As String
        Get
            Return ResourceManager.GetString("SourceCommentD", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property SourceD() As String
        Get
            Return ResourceManager.GetString("SourceD", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property TargetFields() As String
        Get
            Return ResourceManager.GetString("TargetFields", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property TargetFieldsD() As String
        Get
            Return ResourceManager.GetString("TargetFieldsD", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property TooltipText() As String
        Get
            Return ResourceManager.GetString("TooltipText", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property TooltipTextD() As String
        Get
            Return ResourceManager.GetString("TooltipTextD", resourceCulture)
        End Get
    End Property
End Class
