' Attaches preference metadata to a property: a default value, two PrefType modes and a SyncType
' flag set. The constructor stores all four, and the properties read or replace them afterwards.
Option Strict On
Option Explicit On
''' <summary>
''' Only properties can carry this attribute, and since AllowMultiple keeps its default of False,
''' each property carries at most one.
''' </summary>
<AttributeUsage(AttributeTargets.Property)> _
Public Class PrefOptionAttribute
    Inherits System.Attribute
    ''' <summary>
    ''' PrefType values are mutually exclusive choices, not combinable flags.
    ''' </summary>
    Public Enum PrefType
        StandardPref = 0
        GlobalPref = 1
        PrivatePref = 2
        NoSyncPref = 3
    End Enum

    ''' <summary>
    ''' Each member is a distinct power of two so members combine with Or, e.g. beforeWrite Or
    ''' beforeRead = 6.
    ''' </summary>
    <Flags()> _
    Public Enum SyncType
        NormalData = 1
        beforeWrite = 2
        beforeRead = 4
        QuickChangeData = 8
        HistoryData = 16
        ''' <summary>
        ''' Sums every single flag: 1+2+4+8+16 = 31.
        ''' </summary>
        ALL_DATA = NormalData Or beforeWrite Or beforeRead Or QuickChangeData Or HistoryData
    End Enum

    ''' <summary> DefaultValue </summary>
    Private _DefaultValue As Object


    ''' <summary>
    ''' As an attribute argument, the default must be a constant expression, a GetType result or an
    ''' array.
    ''' </summary>
    Public Property DefaultValue() As Object
        Get

            Return _DefaultValue
        End Get
        Set(ByVal Value As Object)

            _DefaultValue = Value
        End Set
    End Property


    ''' <summary> StandardMode </summary>
    Private _StandardMode As PrefType


    Public Property StandardMode() As PrefType
        Get

            Return _StandardMode
        End Get
        Set(ByVal Value As PrefType)

            _StandardMode = Value
        End Set
    End Property


    ''' <summary> GlobalMode </summary>
    Private _GlobalMode As PrefType


    Public Property GlobalMode() As PrefType
        Get

            Return _GlobalMode
        End Get
        Set(ByVal Value As PrefType)

            _GlobalMode = Value
        End Set
    End Property


    ''' <summary> SyncPriority </summary>
    Private _SyncPriority As SyncType


    Public Property SyncPriority() As SyncType
        Get

            Return _SyncPriority
        End Get
        Set(ByVal Value As SyncType)

            _SyncPriority = Value
        End Set
    End Property


    ''' <summary> Constructor </summary>
    Public Sub New(ByVal oDefaultValue As Object, ByVal oStandardMode As PrefType, ByVal oGlobalMode As PrefType, Optional ByVal oSyncPriority As SyncType = SyncType.NormalData)
        _DefaultValue = oDefaultValue
        _StandardMode = oStandardMode
        _GlobalMode = oGlobalMode
        ' An omitted priority stores NormalData (1).
        _SyncPriority = oSyncPriority
    End Sub
End Class
