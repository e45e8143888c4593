''' <summary>
''' One call: its number and where it comes from, direction, state, times, and the record it was
''' matched to. The AttributeDataMapping of each property tells the history database, the lists
''' and the search cache what to do with it.
''' </summary>
Public Class CallHistoryItem

    <AttributeDataMapping(IsDB:=True, IsID:=True, IsSearch:=True, Type:=DbType.Guid)> _
    Public Property CallID As Guid

    <AttributeDataMapping(IsDB:=True, IsDisplay:=True, IsSearch:=True, DisplayName:="Nummer", Size:=50)> _
    Public Property CallNumber As String = String.Empty

    <AttributeDataMapping(IsDB:=True, IsSearch:=True, Size:=10)> _
    Public Property CallCountryCode As String = String.Empty

    <AttributeDataMapping(IsDB:=True, IsDisplay:=True, DisplayName:="Land", Size:=50)> _
    Public Property CallCountry As String = String.Empty

    <AttributeDataMapping(IsDB:=True, Size:=10)> _
    Public Property CallAreaCode As String = String.Empty

    <AttributeDataMapping(IsDB:=True, IsDisplay:=True, DisplayName:="Region", Size:=50)> _
    Public Property CallArea As String = String.Empty

    ''' <summary>The own line's number the call came in on or went out from.</summary>
    <AttributeDataMapping(IsDB:=True, IsDisplay:=True, DisplayName:="Adresse", Size:=50)> _
    Public Property CallAddress As String = String.Empty

    <AttributeDataMapping(IsDB:=True, Type:=DbType.Int16)> _
    Public Property CallDirection As CallHistoryItemDirection

    <AttributeDataMapping(IsDB:=True, IsStateIndex:=True, Type:=DbType.Int16)> _
    Public Property CallState As CallHistoryItemStates

    <AttributeDataMapping(IsDB:=True, IsDisplay:=True, DisplayName:="Datum", Type:=DbType.Date)> _
    Public Property CallStartDate As Date = g_dZeroDate

    <AttributeDataMapping(IsDB:=True, Type:=DbType.Date)> _
    Public Property CallEndDate As Date = g_dZeroDate

    <AttributeDataMapping(IsDB:=True, IsSearch:=True, IsImageIndex:=True, Type:=DbType.Int16)> _
    Public Property RecordType As CallHistoryItemTypes

    <AttributeDataMapping(IsDB:=True, IsSearch:=True, Size:=50)> _
    Public Property RecordID As String = String.Empty

    <AttributeDataMapping(IsDB:=True, IsDisplay:=True, IsSearch:=True, DisplayName:="Name", Size:=255)> _
    Public Property RecordName As String = String.Empty

    <AttributeDataMapping(IsDB:=True, IsDisplay:=True, IsSearch:=True, DisplayName:="Extra", Size:=255)> _
    Public Property RecordLocation As String = String.Empty

    ''' <summary>The note the user writes to the call.</summary>
    <AttributeDataMapping(IsDB:=True, IsDisplay:=True, DisplayName:="Notiz", Size:=254)> _
    Public Property RecordDescription As String = String.Empty

    ''' <summary>The data source (search cache) the record was found in.</summary>
    <AttributeDataMapping(IsDB:=True, IsDisplay:=True, IsSearch:=True, DisplayName:="Quelle", Size:=50)> _
    Public Property RecordSource As String = String.Empty

    <AttributeDataMapping(IsDB:=True, IsDisplay:=True, IsSearch:=True, DisplayName:="Feld", Size:=50)> _
    Public Property RecordPhoneField As String = String.Empty

    ''' <summary>True once a history of the call was created in the host.</summary>
    <AttributeDataMapping(IsDB:=True, IsDisplay:=True, DisplayName:="Protokolliert", Type:=DbType.Boolean)> _
    Public Property RecordFlag As Boolean

    <AttributeDataMapping(IsDisplay:=True, DisplayName:="Richtung")> _
    Public ReadOnly Property CallDirectionString As String
        Get
            Select Case CallDirection
                Case CallHistoryItemDirection.Incoming : Return GlobalRes.Direction_Incoming
                Case CallHistoryItemDirection.Outgoing : Return GlobalRes.Direction_Outgoing
            End Select
            Return GlobalRes.Direction_Unknown
        End Get
    End Property

    <AttributeDataMapping(IsDisplay:=True, DisplayName:="Status")> _
    Public ReadOnly Property CallStateString As String
        Get
            Dim sText As String = GlobalRes.ResourceManager.GetString("State_" & CallState.ToString)
            If sText Is Nothing Then sText = GlobalRes.ResourceManager.GetString(CallState.ToString)
            Return If(sText, CallState.ToString)
        End Get
    End Property

    ''' <summary>Until the end date is set, the time since the start.</summary>
    <AttributeDataMapping(IsDisplay:=True, DisplayName:="Dauer", Type:=DbType.Time)> _
    Public ReadOnly Property Duration As TimeSpan
        Get
            If CallStartDate = g_dZeroDate Then Return TimeSpan.Zero
            If CallEndDate = g_dZeroDate Then Return Now.Subtract(CallStartDate)
            Return CallEndDate.Subtract(CallStartDate)
        End Get
    End Property

    Public ReadOnly Property HasCallNumber As Boolean
        Get
            Return CallNumber IsNot Nothing AndAlso CallNumber.Trim.Length > 0
        End Get
    End Property

End Class
