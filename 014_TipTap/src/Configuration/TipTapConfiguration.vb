Namespace Configuration

    ''' <summary>
    ''' TipTap's preferences, kept in config.xml: TAPI line and number rules, main window, popup,
    ''' remote link to the host, speech, history list columns, data sources of the search cache and
    ''' speed dial entries.
    ''' </summary>
    <XmlRoot("TipTapConfiguration")> _
    Public Class TipTapConfiguration

        Public Property Tapi As New Settings.TapiSection
        Public Property FormTipTap As New Settings.FormTipTapSection
        Public Property FormPopup As New Settings.FormPopupSection
        Public Property ACTRemote As New Settings.ACTRemoteSection
        Public Property SpeechSynthesizer As New Settings.SpeechSynthesizerSection
        Public Property LVCallHistory As New Settings.ListViewSection
        Public Property DataSourceList As New Settings.DataSourceList
        Public Property SpeedDialList As New Settings.SpeedDialList

        ''' <summary>Reads the file; a missing or unreadable file gives the default preferences.</summary>
        Public Shared Function Load(ByVal FileName As String) As TipTapConfiguration
            If System.IO.File.Exists(FileName) Then
                Try
                    Using oStream As New System.IO.FileStream(FileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                        Return DirectCast(New XmlSerializer(GetType(TipTapConfiguration)).Deserialize(oStream), TipTapConfiguration)
                    End Using
                Catch ex As Exception
                    MsgBox(FileName & vbNewLine & ex.Message, MsgBoxStyle.Exclamation)
                End Try
            End If
            Return New TipTapConfiguration
        End Function

        ''' <summary>Writes the file, and its folder when missing.</summary>
        Public Sub Save(ByVal FileName As String)
            Try
                System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(FileName))
                Using oStream As New System.IO.FileStream(FileName, System.IO.FileMode.Create)
                    Dim oSerializer As New XmlSerializer(GetType(TipTapConfiguration))
                    oSerializer.Serialize(oStream, Me)
                End Using
            Catch ex As Exception
                MsgBox(FileName & vbNewLine & ex.Message, MsgBoxStyle.Exclamation)
            End Try
        End Sub

        ''' <summary>
        ''' Keeps the history columns in step with the shown properties of a call: unknown names are
        ''' dropped, missing ones added at the end, checked.
        ''' </summary>
        Public Sub CheckColumns()
            Dim oNames As New Dictionary(Of String, String)
            For Each oProperty As System.Reflection.PropertyInfo In GetType(CallHistoryItem).GetProperties()
                Dim oAttributes() As Object = oProperty.GetCustomAttributes(GetType(AttributeDataMapping), False)
                If oAttributes.Length > 0 AndAlso DirectCast(oAttributes(0), AttributeDataMapping).IsDisplay Then
                    oNames.Add(oProperty.Name, DirectCast(oAttributes(0), AttributeDataMapping).DisplayName)
                End If
            Next
            LVCallHistory.Columns.RemoveAll(Function(c) Not oNames.ContainsKey(c.Name))
            For Each oName In oNames
                Dim oColumn As Settings.ColumnItem = LVCallHistory.Columns.Find(Function(c) c.Name = oName.Key)
                If oColumn Is Nothing Then
                    LVCallHistory.Columns.Add(New Settings.ColumnItem With {.Name = oName.Key, .DisplayName = oName.Value, .Checked = True})
                Else
                    oColumn.DisplayName = oName.Value
                End If
            Next
        End Sub

    End Class

End Namespace

Namespace Configuration.Settings

    Public Class TapiSection
        Public Property DeviceName As String = String.Empty
        Public Property EnableLogging As Boolean
        Public Property UseOwnDialSettings As Boolean
        Public Property DialPrefix As String = String.Empty
        Public Property UseIdleStateAsDisconnectEvent As Boolean
        Public Property UseSwyxLastNumberFilter As Boolean
        Public Property IncomingCallRemovePrefix As Boolean
        ''' <summary>Prefixes removed from incoming numbers, separated by semicolons.</summary>
        Public Property IncomingCallPrefix As String = String.Empty
        Public Property OutgoingCallRemovePrefix As Boolean
        Public Property OutgoingCallPrefix As String = String.Empty
        Public Property IncomingCallAddPrefix As Boolean
        ''' <summary>Prefixes put in front of incoming numbers, separated by semicolons.</summary>
        Public Property IncomingCallAddPrefixes As String = String.Empty
        Public Property OutgoingCallAddPrefix As Boolean
        Public Property OutgoingCallAddPrefixes As String = String.Empty
        Public Property AddZeroToNumberWhileMissing As Boolean = True
        Public Property DontShowFaxNumbers As Boolean = True
        Public Property DialTheCurrentActNumberByPressingEnter As Boolean

        Public ReadOnly Property IncomingPrefixes As String()
            Get
                Return IncomingCallPrefix.Split(";"c)
            End Get
        End Property
        Public ReadOnly Property OutgoingPrefixes As String()
            Get
                Return OutgoingCallPrefix.Split(";"c)
            End Get
        End Property
        Public ReadOnly Property IncomingAddPrefixes As String()
            Get
                Return IncomingCallAddPrefixes.Split(";"c)
            End Get
        End Property
        Public ReadOnly Property OutgoingAddPrefixes As String()
            Get
                Return OutgoingCallAddPrefixes.Split(";"c)
            End Get
        End Property
    End Class

    Public Class FormTipTapSection
        Public Property ShowInTaskbar As Boolean = True
        Public Property StartMinimized As Boolean
        Public Property PopUpOnIncomingCall As Boolean = True
        ''' <summary>Age in days from which calls are dropped at the start; -1: never.</summary>
        Public Property RemoveOldCalls As Integer = -1
        ''' <summary>The main window's bounds and the height of its call history part.</summary>
        Public Property Top As Integer = 50
        Public Property Left As Integer = 50
        Public Property Width As Integer = 800
        Public Property Height As Integer = 600
        Public Property SplitterPosition As Integer = 300
    End Class

    Public Class FormPopupSection
        Public Property PopUpOnIncomingCall As Boolean = True
        Public Property PopUpOnOutgoingCall As Boolean
        Public Property PopUpShowInACTAutomatic As Boolean
        Public Property PopUpClickShowCallHistory As Boolean = True
        Public Property PopUpClickShowInACT As Boolean
        Public Property PopUpClickAnswerDropCall As Boolean
        ''' <summary>Seconds the popup stays; 0: until clicked.</summary>
        Public Property PopupDuration As Integer = 3
    End Class

    Public Class ACTRemoteSection
        Public Property ConnectionStandard As Boolean = True
        Public Property ConnectionUserDefined As Boolean
        Public Property URL As String = String.Empty
    End Class

    Public Class SpeechSynthesizerSection
        Public Property SpeakCallInfoOnPopup As Boolean
    End Class

    Public Class ListViewSection
        Public Property Columns As New ColumnList
        Public Property SortColumnName As String = String.Empty
        Public Property SortDirection As SortOrder = SortOrder.None
    End Class

    Public Class ColumnList
        Inherits List(Of ColumnItem)

        Public Function IsChecked(ByVal Name As String) As Boolean
            Dim oColumn As ColumnItem = Find(Function(c) c.Name = Name)
            Return oColumn IsNot Nothing AndAlso oColumn.Checked
        End Function
    End Class

    ''' <summary>A history column: the property shown and whether it is shown.</summary>
    Public Class ColumnItem
        Public Property Name As String = String.Empty
        Public Property DisplayName As String = String.Empty
        Public Property Checked As Boolean

        Public Overrides Function ToString() As String
            Return Translate(DisplayName)
        End Function
    End Class

    ''' <summary>The data sources of the search cache, found by name; at most 10 (FormConfiguration).</summary>
    Public Class DataSourceList
        Inherits List(Of DataSourceItem)

        Default Public Overloads ReadOnly Property Item(ByVal Name As String) As DataSourceItem
            Get
                Return Find(Function(d) d.Name = Name)
            End Get
        End Property

        Public Overloads Function Contains(ByVal Name As String) As Boolean
            Return Item(Name) IsNot Nothing
        End Function

        Public Overloads Sub Remove(ByVal ID As Guid)
            RemoveAll(Function(d) d.ID = ID)
        End Sub
    End Class

    ''' <summary>
    ''' A data source: for the host (Type ACT) Connection is the server, DataQuery the database and
    ''' Tag the options ("Name=value" pairs) that ImporterACT reads.
    ''' </summary>
    Public Class DataSourceItem
        Public Property ID As Guid = Guid.NewGuid
        Public Property Name As String = String.Empty
        Public Property Type As TipTapDataSourceType = TipTapDataSourceType.Unknown
        Public Property Connection As String = String.Empty
        Public Property DataQuery As String = String.Empty
        Public Property Tag As String = String.Empty
    End Class

    Public Class SpeedDialList
        Inherits List(Of SpeedDialItem)

        ''' <summary>The speed dial keys 0 to 9.</summary>
        Public ReadOnly Property MaxCount As Integer
            Get
                Return 10
            End Get
        End Property

        ''' <summary>MaxCount empty entries.</summary>
        Public Sub Reset()
            Clear()
            For i As Integer = 0 To MaxCount - 1
                Add(New SpeedDialItem)
            Next
        End Sub
    End Class

    Public Class SpeedDialItem
        Public Property Description As String = String.Empty
        Public Property Number As String = String.Empty
    End Class

End Namespace
