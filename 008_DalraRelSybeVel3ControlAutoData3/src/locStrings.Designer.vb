Option Strict On
Option Explicit On

Imports System

'''<summary>
'''  Eine stark typisierte Ressourcenklasse zum Suchen von lokalisierten Zeichenfolgen usw.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
Friend Class locStrings

    Private Shared resourceMan As Global.System.Resources.ResourceManager

    Private Shared resourceCulture As Global.System.Globalization.CultureInfo

    Friend Sub New()
        MyBase.New
    End Sub

    '''<summary>
    '''  Gibt die zwischengespeicherte ResourceManager-Instanz zurück, die von dieser Klasse verwendet wird.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("DalraRel.SybeVel3.Control.AutoData3.locStrings", GetType(locStrings).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property

    '''<summary>
    '''  Überschreibt die CurrentUICulture-Eigenschaft des aktuellen Threads für alle
    '''  Ressourcenzuordnungen, die diese stark typisierte Ressourcenklasse verwenden.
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

    Friend Shared ReadOnly Property ACTOptNichtGefunden() As String
        Get
            Return ResourceManager.GetString("ACTOptNichtGefunden", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property DemoAbbruch() As String
        Get
            Return ResourceManager.GetString("DemoAbbruch", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property EineOptionAuswählen() As String
        Get
            Return ResourceManager.GetString("EineOptionAuswählen", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property EintragEntfernen() As String
        Get
            Return ResourceManager.GetString("EintragEntfernen", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property EintragVorhanden() As String
        Get
            Return ResourceManager.GetString("EintragVorhanden", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property EintragZuLang() As String
        Get
            Return ResourceManager.GetString("EintragZuLang", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property FehlerBeiSetField() As String
        Get
            Return ResourceManager.GetString("FehlerBeiSetField", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property FehlerCalcSource() As String
        Get
            Return ResourceManager.GetString("FehlerCalcSource", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property FehlerDisplayOutput() As String
        Get
            Return ResourceManager.GetString("FehlerDisplayOutput", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property FehlerFormularMode() As String
        Get
            Return ResourceManager.GetString("FehlerFormularMode", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property FehlerSelectPicklist() As String
        Get
            Return ResourceManager.GetString("FehlerSelectPicklist", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property FehlerUsePicklist() As String
        Get
            Return ResourceManager.GetString("FehlerUsePicklist", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property FeldNichtGefunden() As String
        Get
            Return ResourceManager.GetString("FeldNichtGefunden", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property FeldUeberschreiben() As String
        Get
            Return ResourceManager.GetString("FeldUeberschreiben", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property GroeßeEinstellen() As String
        Get
            Return ResourceManager.GetString("GroeßeEinstellen", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgAenderungenVerwerfen() As String
        Get
            Return ResourceManager.GetString("MsgAenderungenVerwerfen", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgWriteTestmode() As String
        Get
            Return ResourceManager.GetString("MsgWriteTestmode", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property PicklistEinstellen() As String
        Get
            Return ResourceManager.GetString("PicklistEinstellen", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property PicklistFalscherTyp() As String
        Get
            Return ResourceManager.GetString("PicklistFalscherTyp", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property PicklistNichtGefunden() As String
        Get
            Return ResourceManager.GetString("PicklistNichtGefunden", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property propMsgTextStandard() As String
        Get
            Return ResourceManager.GetString("propMsgTextStandard", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property propSourceCommentStandard() As String
        Get
            Return ResourceManager.GetString("propSourceCommentStandard", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property QuelleEinstellen() As String
        Get
            Return ResourceManager.GetString("QuelleEinstellen", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property Registrierungsfehler() As String
        Get
            Return ResourceManager.GetString("Registrierungsfehler", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property TargetEinstellen() As String
        Get
            Return ResourceManager.GetString("TargetEinstellen", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property VorgangAbgebrochen() As String
        Get
            Return ResourceManager.GetString("VorgangAbgebrochen", resourceCulture)
        End Get
    End Property
End Class
