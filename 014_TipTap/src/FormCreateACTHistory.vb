''' <summary>
''' Collects activity types and history types from the caller, then fills three linked combo boxes
''' from them and reports the chosen history type. AddActivityHistoryType must be called for every
''' pair before InitComboboxes. InitComboboxes maps a history ID to its activity, lists all
''' activities, and narrows the history and regarding lists to that activity. The two arrays and
''' their counts are the shared state, and each history type points to its activity by ID. Picking
''' another activity rebuilds the dependent lists, and GetSelectedHistoryID reads the result.
''' </summary>
Public Class FormCreateACTHistory

    Private m_aActivityTypes() As ActivityType 'Enthält alle vorhandenen Activity-Types mit einem Zeiger auf eine Regardings-Zeichenfolge
    Private m_aHistoryTypes() As HistoryType   'Enthält alle vorhandenen History-Types mit einem Zeiger auf einen Activity-Typ
    ''' <summary>
    ''' Number of filled slots in each array; once an entry exists, the array length equals its
    ''' count.
    ''' </summary>
    Private m_lActivityTypeCount As Integer
    Private m_lHistoryTypeCount As Integer

#Region " Private Classes "
    Private Class ActivityType
        Public ID As Integer
        Public Name As String
        Public Regardings() As String
        Public Sub New(ByVal sName As String, ByVal lID As Integer, ByVal aRegardings() As String)
            Me.Name = sName
            Me.ID = lID
            Me.Regardings = aRegardings
        End Sub
        Public Overrides Function ToString() As String
            Return Me.Name
        End Function
    End Class

    Private Class HistoryType
        Public ID As Integer
        Public Name As String
        Public ActivityID As Integer
        Public Sub New(ByVal sName As String, ByVal lID As Integer, ByVal lActivityID As Integer)
            Me.Name = sName
            Me.ID = lID
            Me.ActivityID = lActivityID
        End Sub
        Public Overrides Function ToString() As String
            Return Me.Name
        End Function
    End Class

#End Region

    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        'Hinzufügen von Initialisierungen nach dem InitializeComponent()-Aufruf.
        Me.Icon = GlobalRes.iconTipTap

        Me.m_lActivityTypeCount = 0
        Me.m_lHistoryTypeCount = 0
        ' Each array starts with one empty slot while its count is 0; the first add resizes to
        ' length 1 and fills that slot.
        ReDim Me.m_aActivityTypes(0)
        ReDim Me.m_aHistoryTypes(0)
    End Sub

#Region " Daten hinzufügen "

    'Muss aufgerufen werden, bevor InitComboboxes aufgerufen wird
    Public Sub AddActivityHistoryType(ByVal ActivityName As String, ByVal ActivityID As Integer, ByVal HistoryName As String, ByVal HistoryID As Integer, ByVal aRegardings() As String)
        ' Entries are keyed by ID, so a repeated history ID or activity ID is skipped and the
        ' first call's name, activity link and regardings are kept. For example, adding (activity
        ' 1, history 17) and then (activity 1, history 18) yields one activity and two history
        ' types.
        Dim bFound As Boolean = False
        For i As Integer = 0 To Me.m_lHistoryTypeCount - 1
            If Me.m_aHistoryTypes(i).ID = HistoryID Then
                bFound = True
                Exit For
            End If
        Next
        If bFound = False Then
            Me.m_lHistoryTypeCount += 1
            ReDim Preserve Me.m_aHistoryTypes(Me.m_lHistoryTypeCount - 1)
            Me.m_aHistoryTypes(Me.m_lHistoryTypeCount - 1) = New HistoryType(HistoryName, HistoryID, ActivityID)
        End If

        bFound = False
        For i As Integer = 0 To Me.m_lActivityTypeCount - 1
            If Me.m_aActivityTypes(i).ID = ActivityID Then
                bFound = True
                Exit For
            End If
        Next
        If bFound = False Then
            Me.m_lActivityTypeCount += 1
            ReDim Preserve Me.m_aActivityTypes(Me.m_lActivityTypeCount - 1)
            ' Length - 1 equals m_lActivityTypeCount - 1 here, because the ReDim just above sized
            ' the array to the count.
            Me.m_aActivityTypes(Me.m_aActivityTypes.Length - 1) = New ActivityType(ActivityName, ActivityID, aRegardings)
        End If

    End Sub

    Public Sub InitComboboxes(ByVal HistoryID As Integer)
        Dim lActivityID As Integer

        lActivityID = Me.GetActivityID(HistoryID)

        With Me.cbxActivityType
            .Items.Clear()
            .Items.AddRange(Me.m_aActivityTypes)
        End With

        'Falls kein Activity zu HistoryType gefunden wurde, gibs sie annahme, dass es sich um den
        'Standard Anruf-Eintrag (ID 17 handelt)
        If lActivityID = -999 Then
            HistoryID = 17
            lActivityID = Me.GetActivityID(HistoryID)
        End If

        If lActivityID > -999 Then
            Me.SelectActivityType(lActivityID)

            ' History types are filtered before SelectHistoryType runs, because that method only
            ' searches the items now in cbxHistoryType. If HistoryID is not among them, the first
            ' item set by SetHistoryTypes stays selected.
            Me.SetRegardings(lActivityID)
            Me.SetHistoryTypes(lActivityID)
            Me.SelectHistoryType(HistoryID)
        End If
    End Sub

    ''' <summary>
    ''' Linear search in which the first match wins; -999 is the not-found marker that
    ''' InitComboboxes checks.
    ''' </summary>
    Private Function GetActivityID(ByVal HistoryID As Integer) As Integer
        For i As Integer = 0 To Me.m_aHistoryTypes.Length - 1
            If Me.m_aHistoryTypes(i).ID = HistoryID Then
                Return Me.m_aHistoryTypes(i).ActivityID
            End If
        Next
        Return -999
    End Function

    ''' <summary>
    ''' Sets SelectedIndex on each match; with unique IDs at most one index is set, and with no
    ''' match the previous selection stays.
    ''' </summary>
    Private Sub SelectActivityType(ByVal ActivityID As Integer)
        With Me.cbxActivityType
            For i As Integer = 0 To .Items.Count - 1
                If DirectCast(.Items(i), ActivityType).ID = ActivityID Then
                    .SelectedIndex = i
                End If
            Next
        End With
    End Sub

    Private Sub SelectHistoryType(ByVal HistoryID As Integer)
        With Me.cbxHistoryType
            For i As Integer = 0 To .Items.Count - 1
                If DirectCast(.Items(i), HistoryType).ID = HistoryID Then
                    .SelectedIndex = i
                End If
            Next
        End With
    End Sub

    Private Function GetHistoryTypeCount(ByVal ActivityID As Integer) As Integer
        Dim lCount As Integer = 0
        For i As Integer = 0 To Me.m_lHistoryTypeCount - 1
            If Me.m_aHistoryTypes(i).ActivityID = ActivityID Then
                lCount += 1
            End If
        Next
        Return lCount
    End Function

    Private Sub SetHistoryTypes(ByVal ActivityID As Integer)
        ' A counting pass sizes the array first; with zero matches the bound is -1, giving an
        ' empty array and an empty combo box.
        Dim aHistoryTypes(Me.GetHistoryTypeCount(ActivityID) - 1) As HistoryType
        Dim l As Integer = 0
        For i As Integer = 0 To Me.m_lHistoryTypeCount - 1
            If Me.m_aHistoryTypes(i).ActivityID = ActivityID Then
                aHistoryTypes(l) = Me.m_aHistoryTypes(i)
                l += 1
            End If
        Next

        With Me.cbxHistoryType
            .Items.Clear()
            .Items.AddRange(aHistoryTypes)
            'Einen Standard-Wert setzen
            If .Items.Count > 0 Then
                .SelectedIndex = 0
            End If
        End With
    End Sub

    ''' <summary>
    ''' The list is cleared only when the activity ID is found, so an unknown ID leaves the old
    ''' entries; a Nothing regardings array leaves it empty.
    ''' </summary>
    Private Sub SetRegardings(ByVal ActivityID As Integer)
        'Regardings für ausgewählten Activity-Type laden und auswählen
        For i As Integer = 0 To Me.m_lActivityTypeCount - 1
            If Me.m_aActivityTypes(i).ID = ActivityID Then
                Me.cbxRegarding.Items.Clear()
                If Me.m_aActivityTypes(i).Regardings IsNot Nothing Then
                    Me.cbxRegarding.Items.AddRange(Me.m_aActivityTypes(i).Regardings)
                End If
            End If
        Next
    End Sub

#End Region

    Private Sub cbxActivityType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxActivityType.SelectedIndexChanged
        ' Selections made by InitComboboxes before the form is shown do not rebuild the lists
        ' here, since InitComboboxes sets them itself.
        If Me.Visible = True Then
            Me.SetHistoryTypes(DirectCast(Me.cbxActivityType.SelectedItem, ActivityType).ID)
            Me.SetRegardings(DirectCast(Me.cbxActivityType.SelectedItem, ActivityType).ID)
        End If
    End Sub

    Public Function GetSelectedHistoryID() As Integer
        'Falls HistoryType-Auswahl ungültig ist, Standard-Eintrag (Anruf) auswählen
        If Me.cbxHistoryType.SelectedItem Is Nothing Then
            ' 17 is returned whenever no history type is selected, for example when the chosen
            ' activity has none.
            Return 17
        End If
        ' Items in this combo box are added by SetHistoryTypes as HistoryType objects, which the
        ' cast relies on.
        Return DirectCast(Me.cbxHistoryType.SelectedItem, HistoryType).ID
    End Function
End Class
