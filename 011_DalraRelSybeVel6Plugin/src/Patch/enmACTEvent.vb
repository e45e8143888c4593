' Holds the ACT! events as bit flags, so several events can be joined with Or into one value and
' each tested with And; Never, at zero, means no event.
Namespace Patch

    ''' <summary>
    ''' Local enumeration for the ACT! events
    ''' </summary>
    <Flags()> _
    Public Enum enmACTEvent
        Never = 0
        ''' <summary>
        ''' EveryEvent is the single bit 1, not the Or of the other flags, so it must be checked on
        ''' its own.
        ''' </summary>
        EveryEvent = 1
        OnLoad = 2
        OnBeforeLogOn = 4
        OnAfterLogOn = 8
        OnCurrentViewChanged = 16
        SizeChanged = 32
        ResizeEnd = 64
        OnBeforeLogOff = 128
        OnAfterLogOff = 256
        OnUnload = 512
        ClickBotEvent = 1024
        OnViewLoaded = 2048
        OnCurrentContactChanged = 4096
        OnCurrentCompanyChanged = 8192
        OnCurrentGroupChanged = 16384
        OnCurrentOpportunityChanged = 32768
        OnActivePanelChanged = 65536
        OnExecuteCommandCompleted = 131072
        OnViewUnLoaded = 262144
    End Enum

End Namespace
