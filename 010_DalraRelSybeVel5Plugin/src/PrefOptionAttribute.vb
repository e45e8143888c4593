Imports Act.Shared.Config
Imports Act.Shared.Utilities



''' <summary>
''' Marks a settings property with its default value, how it is stored in standard and in global
''' mode, and when it is synchronised. Because this is an attribute, its arguments must be
''' constants, GetType expressions or arrays of these.
''' </summary>
<AttributeUsage(AttributeTargets.Property)> _
Public Class PrefOptionAttribute
    Inherits Attribute

    ''' <summary>
    ''' oSyncPriority is NormalData when it is left out.
    ''' </summary>
    Public Sub New(ByVal oDefaultValue As Object, ByVal oStandardMode As PrefType, ByVal oGlobalMode As PrefType, Optional ByVal oSyncPriority As SyncType = SyncType.NormalData)
        _DefaultValue = oDefaultValue
        _StandardMode = oStandardMode
        _GlobalMode = oGlobalMode
        Me._SyncPriority = oSyncPriority

    End Sub


    Public Property DefaultValue As Object
    Public Property StandardMode As PrefType
    Public Property GlobalMode As PrefType
    Public Property SyncPriority As SyncType
    Public Enum PrefType
        StandardPref
        GlobalPref
        PrivatePref
        NoSyncPref
    End Enum ' (StandardPref, GlobalPref, PrivatePref, NoSyncPref)
    ''' <summary>
    ''' These are flags, so values combine bitwise. For example, beforeWrite Or beforeRead = 6.
    ''' </summary>
    <Flags()> _
    Public Enum SyncType '(NormalData, beforeWrite, beforeRead, QuickChangeData, HistoryData, ALL_DATA)
        NormalData = 1
        beforeWrite = 2
        beforeRead = 4
        QuickChangeData = 8
        HistoryData = 16
        ''' <summary>
        ''' This is the union of all other flags: 1 + 2 + 4 + 8 + 16 = 31. A new flag has to be
        ''' added here as well.
        ''' </summary>
        ALL_DATA = 31
    End Enum

End Class


#Region "ResPreferences"
'''<summary>
'''  Eine stark typisierte Ressourcenklasse zum Suchen von lokalisierten Zeichenfolgen usw.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"), _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
 Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
 Friend Class ResPreferences

    Private Shared resourceMan As Global.System.Resources.ResourceManager

    Private Shared resourceCulture As Global.System.Globalization.CultureInfo

    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Friend Sub New()
        MyBase.New()
    End Sub

    '''<summary>
    '''  Gibt die zwischengespeicherte ResourceManager-Instanz zurück, die von dieser Klasse verwendet wird.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            ' The manager is created on first access and reused by later calls.
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                ' The base name must match the full name of the embedded resource, or lookups
                ' fail with MissingManifestResourceException.
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("DalraRel.SybeVel5.Plugin.ResPreferences", GetType(ResPreferences).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property

    '''<summary>
    '''  Überschreibt die CurrentUICulture-Eigenschaft des aktuellen Threads für alle
    '''  Ressourcenzuordnungen, die diese stark typisierte Ressourcenklasse verwenden.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            ' Nothing means lookups use the current thread's CurrentUICulture.
            Return resourceCulture
        End Get
        Set(ByVal value As Global.System.Globalization.CultureInfo)
            resourceCulture = value
        End Set
    End Property

    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Property cannot be read sage.
    '''</summary>
    Friend Shared ReadOnly Property PropertyNotReadable() As String
        Get
            ' GetString returns Nothing when the key is not found.
            Return ResourceManager.GetString("PropertyNotReadable", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Property cannot be set sage.
    '''</summary>
    Friend Shared ReadOnly Property PropertyNotWritable() As String
        Get
            Return ResourceManager.GetString("PropertyNotWritable", resourceCulture)
        End Get
    End Property
End Class
#End Region
