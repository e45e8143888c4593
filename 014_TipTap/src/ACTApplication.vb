' Connects to a running ACT desktop instance through a .NET Remoting proxy and through a search of
' local processes. Each remote-facing member first calls CreateRemotingObject, which builds the
' proxy once and then reuses it. The proxy URL comes from the constructor or from a per-user
' registry value. Most of these members then check that a database is open before they forward the
' request, and they record failures in the inherited error state instead of throwing. The running
' program's process is found with a WMI query filtered by executable name and owner, with a plain
' process scan as fallback, and BringToFront activates that process's main window. Installation is
' detected from an install path in the local-machine registry, with a fallback to the 64-bit
' registry view.
Option Strict Off
Imports DalraRel.ACTRemote' sometimes weird errors if reference is set to project nothing else
Imports Microsoft.Win32
Imports System.Management

Public Class ACTApplication
    Inherits BaseErrorMessage

    ' Declarations for Serials
    Private m_sACTSQLInstanceName As String

    ' Private declarations 
    Private m_oACTApp As DalraRel.ACTRemote.Remote.ACTApp
    ''' <summary>
    ''' URL given to the constructor; when it is empty, GetRemotingURL reads the URL from the
    ''' current user's registry instead.
    ''' </summary>
    Private m_sRemotingURL As String

    ' Consts ACT
    Private Const cACTSQLInstanceName As String = "ACT7"
    ''' <summary>
    ''' WHERE clause for the Win32_Process query in GetACTProcessID; it names the same four
    ''' executables as the comma-separated list below, which feeds the fallback scan.
    ''' </summary>
    Private Const cACTProccessQueryCondition As String = "Name = ""act7.exe"" or Name = ""act8.exe"" or Name = ""act!.exe"" or Name = ""actsage.exe"""
    ''' <summary>
    ''' The fallback scan searches this whole string for a process's file name, ignoring case, so
    ''' the order and the commas do not matter.
    ''' </summary>
    Private Const cACTProccessNameList As String = "act7.exe,act8.exe,actsage.exe,act!.exe"
    Private Const cACTInstallationRegKey As String = "SOFTWARE\ACT\Install"
    Private Const cACTInstallationRegValue As String = "InstallPath"
    ''' <summary>
    ''' IsInstalled counts the program as installed only when this file lies directly in the install
    ''' folder read from the registry.
    ''' </summary>
    Private Const cACTInstallationSampleFile As String = "act.ui.dll"

    ' Consts ACTRemote
    Private Const cACTRemoteServerName As String = "SybeVel.ACTRemote"
    Private Const cACTRemoteRegistryKeyRemoteHostURL As String = "SOFTWARE\DalraRel\Remoting\{0}"
    Private Const cACTRemoteRegistryValueRemoteHostURL As String = "RemotingURL"


#Region " API declarations "
    'API-Deklaration SetForegroundWindow auch um Vollbildmodus an Vordergrund zu bringen
    Private Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As IntPtr) As Int32
    ''' <summary>
    ''' IsIconic returns nonzero when the window is minimized; OpenIcon restores such a window, and
    ''' BringToFront calls it before activating the window.
    ''' </summary>
    Private Declare Auto Function IsIconic Lib "user32" (ByVal hwnd As IntPtr) As Integer
    Private Declare Auto Function OpenIcon Lib "user32" (ByVal hwnd As IntPtr) As Integer
#End Region


#Region "Public Properties and Methods"

    ''' <summary>
    ''' Leaving RemotingURL at its empty default makes CreateRemotingObject look the URL up in the
    ''' registry on first use.
    ''' </summary>
    Public Sub New(Optional ByVal RemotingURL As String = "")
        m_sRemotingURL = RemotingURL
        ClearError()
    End Sub

    ''' <summary>
    ''' Returns the InstallPath value, or an empty string when the key cannot be opened in either
    ''' registry view or the value is missing.
    ''' </summary>
    Public Function GetInstallationFolder() As String
        ' read from registry
        Dim regkey As RegistryKey

        regkey = Registry.LocalMachine.OpenSubKey(cACTInstallationRegKey)
        ' The default view of HKEY_LOCAL_MACHINE may be the redirected 32-bit one. When that view
        ' yields no key or an empty value, the key is opened again in the 64-bit view through
        ' Access64BitRegistry.
        If regkey Is Nothing OrElse String.IsNullOrEmpty(CStr(regkey.GetValue(cACTInstallationRegValue, String.Empty))) Then regkey = Access64BitRegistry._openSubKey(Registry.LocalMachine, cACTInstallationRegKey, False, Access64BitRegistry.RegWow64Options.KEY_WOW64_64KEY)
        If regkey Is Nothing Then Return String.Empty

        ' The 64-bit key can exist without the value, and the empty-string default then comes back
        ' unchanged.
        Return CStr(regkey.GetValue(cACTInstallationRegValue, String.Empty))
    End Function

    ''' <summary>
    ''' Example: InstallPath "C:\P" is accepted only if the folder C:\P exists and C:\P\act.ui.dll
    ''' exists in it; an empty path fails at the first check.
    ''' </summary>
    Public Function IsInstalled() As Boolean
        Dim sACTInstallationPath As String
        sACTInstallationPath = GetInstallationFolder()
        If sACTInstallationPath = String.Empty OrElse System.IO.Directory.Exists(sACTInstallationPath) = False Then Return False
        If System.IO.File.Exists(sACTInstallationPath & "\" & cACTInstallationSampleFile) = False Then Return False
        Return True
    End Function

    ''' <summary>
    ''' A process id of 0 means neither the WMI lookup nor the fallback scan found a matching
    ''' process.
    ''' </summary>
    Public Function IsACTRunning() As Boolean
        ClearError()
        Return (Me.GetACTProcessID <> 0)
    End Function

    ''' <summary>
    ''' Restores and activates the main window of the found process. Return codes from the Win32
    ''' calls are checked but not reported. When no process is found the method just returns, though
    ''' GetACTProcess may already have shown a message box.
    ''' </summary>
    Public Sub BringToFront()
        ClearError()
        Dim objProcess As Process
        Dim lgnHwnd As IntPtr
        Dim intRc As Integer

        objProcess = GetACTProcess()
        If objProcess Is Nothing Then Exit Sub
        ' MainWindowHandle is IntPtr.Zero when the process has no main window, and the Win32 calls
        ' below then return zero.
        lgnHwnd = objProcess.MainWindowHandle
        If IsIconic(lgnHwnd) <> 0 Then
            ' Window ist minimiert daher vorher die Fensterwiederherstellen
            intRc = OpenIcon(lgnHwnd)
            If intRc = 0 Then
                ' Fehler
            End If
        End If

        'Das als letztes aktivierte Formular wieder anzeigen
        intRc = SetForegroundWindow(lgnHwnd)
        If intRc = 0 Then
            ' Fehler
        End If
    End Sub

    ''' <summary>
    ''' Both properties return an empty string when the proxy cannot be created, and GetSQLQuery
    ''' treats an empty name as a reason to stop.
    ''' </summary>
    Public ReadOnly Property CurrentServer() As String
        Get
            If CreateRemotingObject() = False Then Return String.Empty
            Return m_oACTApp.CurrentServer
        End Get
    End Property
    Public ReadOnly Property CurrentDatabase() As String
        Get
            If CreateRemotingObject() = False Then Return String.Empty
            Return m_oACTApp.CurrentDatabase
        End Get
    End Property

    ''' <summary>
    ''' Opens a separate ACTSQL connection using the server and database names reported by the
    ''' running program, runs the query, then disconnects. It returns the result as a string, or an
    ''' empty string when the proxy, either name or the connection is missing.
    ''' </summary>
    Public Function GetSQLQuery(ByVal Query As String) As String
        Dim oACTSQL As ACTSQL
        Dim sReturnString As String
        ClearError()
        If CreateRemotingObject() = False Then Return String.Empty
        oACTSQL = New ACTSQL
        With oACTSQL
            ' Each property read passes through CreateRemotingObject again, which returns at once
            ' because the proxy already exists.
            .Database = CurrentDatabase
            .Server = CurrentServer
            ' When either name is empty, the method returns without recording an error, so only
            ' the empty result signals the failure.
            If .Database.Length = 0 Or .Server.Length = 0 Then Return String.Empty
            .Connect()
            If .IsConnected Then
                sReturnString = .GetSQLQueryAsString(Query)
                ' A query error is copied into this object's error state, but the returned text is
                ' still passed back and the connection is still closed.
                If .HasAnError Then SetError(.ErrorMessage)
                .Disconnect()
            Else
                sReturnString = String.Empty
                SetError(.ErrorMessage)
            End If
        End With
        Return sReturnString
    End Function

    ''' <summary>
    ''' Returns ViewType.Unknown rather than an error value when no proxy can be created.
    ''' </summary>
    Public ReadOnly Property CurrentView() As ViewType
        Get
            If CreateRemotingObject() = False Then Return ViewType.Unknown
            Return m_oACTApp.CurrentView
        End Get
    End Property

    ' Use only for debugging.
    Public ReadOnly Property CurrentViewDisplayName() As String
        Get
            If CreateRemotingObject() = False Then Return ""
            Return m_oACTApp.CurrentViewDisplayName()
        End Get
    End Property

    ''' <summary>
    ''' Returns False both when the proxy is missing and when the remote side refuses the switch;
    ''' CreateCompanyList and CreateGroupList rely on this result.
    ''' </summary>
    Public Function ChangeCurrentView(ByVal View As ViewType) As Boolean
        If CreateRemotingObject() = False Then Return False
        Return m_oACTApp.ChangeCurrentView(View)
    End Function

    ''' <summary>
    ''' TryGetEditDate also calls the remote refresh directly, to reload a field that comes back
    ''' empty.
    ''' </summary>
    Public Sub RefreshCurrentView()
        If CreateRemotingObject() = False Then Exit Sub
        m_oACTApp.RefreshCurrentView()
    End Sub

    ''' <summary>
    ''' Shows the given contacts in the running program. An error reported by the remote side is
    ''' recorded, but the window is still brought to the front afterwards.
    ''' </summary>
    Public Sub CreateContactList(ByVal GuidList() As System.Guid)
        If Me.CreateRemotingObject = False Then Exit Sub
        Try
            If m_oACTApp.DatabaseIsOpen = False Then
                SetError(ACTApplicationRes.NoACTDatabaseOpen)
                Exit Sub
            End If
            m_oACTApp.ShowContactList(GuidList)
            If m_oACTApp.HasAnError Then
                SetError(ACTApplicationRes.ErrorWhileCreatingContactList & vbCrLf & m_oACTApp.LastErrorMessage)
            End If
            ' BringToFront starts with ClearError, so an error recorded just above is cleared
            ' again before the method returns.
            Me.BringToFront()
        Catch ex As Exception
            SetError(ACTApplicationRes.ErrorWhileCreatingContactList & vbCrLf & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Returns the remote GUID text for the current record, or an empty string on any failure, with
    ''' the reason recorded.
    ''' </summary>
    Public Function GetCurrentGUID() As String
        ClearError()
        If CreateRemotingObject() = False Then Return String.Empty
        Try
            If m_oACTApp.DatabaseIsOpen = False Then
                SetError(ACTApplicationRes.NoACTDatabaseOpen)
                Return String.Empty
            End If
            Return m_oACTApp.GetGUID()
        Catch ex As Exception
            SetError(ACTApplicationRes.ErrorWhileGettingCurrentGuid & vbCrLf & ex.Message)
            Return String.Empty
        End Try
    End Function

    Public Function GetCurrentUserGUID() As String
        ClearError()
        If CreateRemotingObject() = False Then Return String.Empty
        Try
            If m_oACTApp.DatabaseIsOpen = False Then
                SetError(ACTApplicationRes.NoACTDatabaseOpen)
                Return String.Empty
            End If
            ' The numeric user id is turned into a string, so callers get the same text whatever
            ' the UI language.
            Return m_oACTApp.CurrentUserID.ToString ' language independend
        Catch ex As Exception
            SetError(ex.Message, ACTApplicationRes.ErrorWhileGettingCurrentGuid & " (CurrentUserID)")
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Looks up the contact with the given GUID, finds the edit-date field by name among the
    ''' contact fields, and parses its value into oDate. Only when every step succeeds does the
    ''' method reach the last assignment and return True.
    ''' </summary>
    Public Function TryGetEditDate(ByVal sEntityID As String, ByRef oDate As DateTime) As Boolean
        ClearError()
        Dim oACTEntityType As DalraRel.ACTRemote.Remote.ACTApp.enmACTMainEntityType
        Dim iAnzahlFelder As Integer
        Dim iField As Integer
        Dim oGUID As Guid
        Dim bFound As Boolean
        Dim sLastEditdate As String
        Dim sEditDateFieldName As String

        ' The result stays False, and oDate stays Nothing, on each early Exit Function below.
        TryGetEditDate = False
        oDate = Nothing

        'defines the Edit Date Field Name.
        'here we use only contacts
        'for other entity you can change the field edit date or implement by your self according to you needed.
        sEditDateFieldName = "TBL_CONTACT.EDITDATE"

        oACTEntityType = DalraRel.ACTRemote.Remote.ACTApp.enmACTMainEntityType.etContact
        Try
            ' The Guid constructor throws on text that is not a GUID, such as "abc", and that
            ' error is recorded before any remote call is made.
            oGUID = New Guid(sEntityID)
        Catch ex As Exception
            SetError(ex, ACTApplicationRes.ErrorUnableToConvertXToGUID, sEntityID)
            Exit Function
        End Try
        If Me.CreateRemotingObject = False Then Exit Function
        Try
            If m_oACTApp.DatabaseIsOpen = False Then
                SetError(ACTApplicationRes.NoACTDatabaseOpen)
                Exit Function
            End If
            iAnzahlFelder = m_oACTApp.GetFieldsCount(oACTEntityType)
            bFound = False
            ' The remote API addresses fields by position, so each index from 0 to count-1 is
            ' checked by name. Example: with 40 fields, if index 12 is named
            ' "tbl_contact.editdate", the case-insensitive compare matches there and 12 is used
            ' for the value read.
            For iField = 0 To iAnzahlFelder - 1
                If String.Compare(m_oACTApp.GetFieldName(oACTEntityType, iField), sEditDateFieldName, True) = 0 Then
                    'found the field
                    sLastEditdate = m_oACTApp.GetFieldValueFromMainEntityByGUID(oACTEntityType, iField, oGUID)
                    ' An empty value is taken as stale cached data, so the view is refreshed and
                    ' the value read once more. A second empty value asks the user to save the
                    ' record.
                    If String.IsNullOrEmpty(sLastEditdate) Then
                        ' assume cache
                        m_oACTApp.RefreshCurrentView()
                        sLastEditdate = m_oACTApp.GetFieldValueFromMainEntityByGUID(oACTEntityType, iField, oGUID)
                        ' second try failes as well
                        If String.IsNullOrEmpty(sLastEditdate) Then
                            SetError(ACTApplicationRes.ErrorWhileGettingLastEditDate & vbCrLf & ACTApplicationRes.PleaseTryToSaveTheCurrentRecord)
                            Exit Function
                        End If
                    End If
                    ' TryParse uses the current culture, so the remote date text must follow local
                    ' date settings.
                    If DateTime.TryParse(sLastEditdate, oDate) = True Then
                        bFound = True
                        Exit For
                    Else
                        SetError(ACTApplicationRes.ErrorWhileGettingLastEditDate & vbCrLf & String.Format(ACTApplicationRes.CantRecognizeADateInX, sLastEditdate))
                        Exit Function
                    End If
                End If
            Next
            ' bFound stays False only when no field name matched, because every other path through
            ' the loop exits the function.
            If bFound = False Then
                SetError(ACTApplicationRes.ErrorWhileGettingLastEditDate & vbCrLf & String.Format(ACTApplicationRes.CantFindFieldX, sEditDateFieldName))
                Exit Function
            End If
        Catch ex As Exception
            SetError(ACTApplicationRes.ErrorWhileGettingLastEditDate & vbCrLf & ex.Message)
            Exit Function
        End Try
        TryGetEditDate = True
    End Function

    ''' <summary>
    ''' Writes a history entry of the given duration for the contact. Only exceptions are recorded
    ''' here; the remote error flag is not checked.
    ''' </summary>
    Public Sub RecordContactHistory(ByVal ContactGuid As System.Guid, ByVal Duration As TimeSpan)
        If Me.CreateRemotingObject = False Then Exit Sub
        Try
            If m_oACTApp.DatabaseIsOpen = False Then
                SetError(ACTApplicationRes.NoACTDatabaseOpen)
                Exit Sub
            End If
            m_oACTApp.RecordHistory(ContactGuid, Duration)
        Catch ex As Exception
            SetError(ACTApplicationRes.ErrorWhileCreatingContactHistory & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Passes all values unchanged to the remote CreateContactHistory and then records any error
    ''' the remote side reports.
    ''' </summary>
    Public Sub CreateContactHistory(ByVal ContactGuid As System.Guid, ByVal HistoryTypeID As Integer, ByVal StartDate As Date, ByVal EndDate As Date, ByVal Regarding As String, Optional ByVal Details As String = "")
        ClearError()
        If Me.CreateRemotingObject = False Then Exit Sub
        Try
            If m_oACTApp.DatabaseIsOpen = False Then
                SetError(ACTApplicationRes.NoACTDatabaseOpen)
                Exit Sub
            End If
            m_oACTApp.CreateContactHistory(ContactGuid, HistoryTypeID, StartDate, EndDate, Regarding, Details)
            If m_oACTApp.HasAnError Then
                SetError(ACTApplicationRes.ErrorWhileCreatingContactHistory & vbCrLf & m_oACTApp.LastErrorMessage)
            End If
        Catch ex As Exception
            SetError(ACTApplicationRes.ErrorWhileCreatingContactHistory & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Index selects an entry in the remote list of history types; callers can get the number of
    ''' entries from GetHistoryTypesCount. An empty string means there is no proxy, no open database
    ''' or an exception.
    ''' </summary>
    Public Function GetHistoryTypeName(ByVal Index As Integer) As String
        If Me.CreateRemotingObject = False Then Return String.Empty
        Try
            If m_oACTApp.DatabaseIsOpen = False Then
                SetError(ACTApplicationRes.NoACTDatabaseOpen)
                Return String.Empty
            End If
            Return m_oACTApp.GetHistoryTypeName(Index)
        Catch ex As Exception
            SetError(ex.Message)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' -1 is returned when there is no proxy or no open database.
    ''' </summary>
    Public Function GetHistoryTypeID(ByVal Index As Integer) As Integer
        If Me.CreateRemotingObject = False Then Return -1
        Try
            If m_oACTApp.DatabaseIsOpen = False Then
                SetError(ACTApplicationRes.NoACTDatabaseOpen)
                Return -1
            End If
            Return m_oACTApp.GetHistoryTypeID(Index)
        Catch ex As Exception
            SetError(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' -1 means the count could not be read, as opposed to a real count of zero.
    ''' </summary>
    Public Function GetHistoryTypesCount() As Integer
        If Me.CreateRemotingObject = False Then Return -1
        Try
            If m_oACTApp.DatabaseIsOpen = False Then
                SetError(ACTApplicationRes.NoACTDatabaseOpen)
                Return -1
            End If
            Return m_oACTApp.GetHistoryTypesCount()
        Catch ex As Exception
            SetError(ex.Message)
        End Try
    End Function

    Public Function GetHistoryTypeActivityName(ByVal Index As Integer) As String
        If Me.CreateRemotingObject = False Then Return String.Empty
        Try
            If m_oACTApp.DatabaseIsOpen = False Then
                SetError(ACTApplicationRes.NoACTDatabaseOpen)
                Return String.Empty
            End If
            Return m_oACTApp.GetHistoryTypeActivityName(Index)
        Catch ex As Exception
            SetError(ex.Message)
            Return String.Empty
        End Try
    End Function

    Public Function GetHistoryTypeActivityID(ByVal Index As Integer) As Integer
        If Me.CreateRemotingObject = False Then Return -1
        Try
            If m_oACTApp.DatabaseIsOpen = False Then
                SetError(ACTApplicationRes.NoACTDatabaseOpen)
                Return -1
            End If
            Return m_oACTApp.GetHistoryTypeActivityID(Index)
        Catch ex As Exception
            SetError(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' False is returned both for a type that cannot be recorded and for a missing proxy or
    ''' database, so callers can tell the two apart only through the error state.
    ''' </summary>
    Public Function IsHistoryTypeUserRecordable(ByVal Index As Integer) As Boolean
        If Me.CreateRemotingObject = False Then Return False
        Try
            If m_oACTApp.DatabaseIsOpen = False Then
                SetError(ACTApplicationRes.NoACTDatabaseOpen)
                Return False
            End If
            Return m_oACTApp.IsHistoryTypeUserRecordable(Index)
        Catch ex As Exception
            SetError(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns Nothing, not an empty array, when there is no proxy, no open database or an
    ''' exception.
    ''' </summary>
    Public Function GetHistoryTypePickListValues(ByVal Index As Integer) As String()
        If Me.CreateRemotingObject = False Then Return Nothing
        Try
            If m_oACTApp.DatabaseIsOpen = False Then
                SetError(ACTApplicationRes.NoACTDatabaseOpen)
                Return Nothing
            End If
            Return m_oACTApp.GetHistoryTypePickListValues(Index)
        Catch ex As Exception
            SetError(ex.Message)
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Reads all five attributes of one history type in a single call to fill the ByRef values. A
    ''' remote error flag is recorded but True is still returned, so callers must check the error
    ''' state as well.
    ''' </summary>
    Public Function TryGetActivityHistoryType(ByVal Index As Integer, ByRef HistoryTypeActivityName As String, ByRef HistoryTypeActivityID As Integer, ByRef HistoryTypeName As String, ByRef HistoryTypeID As Integer, ByRef HistoryTypePickListValues() As String) As Boolean
        If Me.CreateRemotingObject = False Then Return False
        Try
            If m_oACTApp.DatabaseIsOpen = False Then
                SetError(ACTApplicationRes.NoACTDatabaseOpen)
                Return False
            End If
            HistoryTypeActivityName = m_oACTApp.GetHistoryTypeActivityName(Index)
            HistoryTypeActivityID = m_oACTApp.GetHistoryTypeActivityID(Index)
            HistoryTypeName = m_oACTApp.GetHistoryTypeName(Index)
            HistoryTypeID = m_oACTApp.GetHistoryTypeID(Index)
            HistoryTypePickListValues = m_oACTApp.GetHistoryTypePickListValues(Index)
            If m_oACTApp.HasAnError Then
                SetError(m_oACTApp.ErrorMessage)
            End If
            Return True
        Catch ex As Exception
            SetError(ex.Message)
            Return False
        End Try
    End Function

    Public Sub CreateCompanyList(ByVal GuidList() As System.Guid)
        If Me.CreateRemotingObject = False Then Exit Sub
        Try
            If m_oACTApp.DatabaseIsOpen = False Then
                SetError(ACTApplicationRes.NoACTDatabaseOpen)
                Exit Sub
            End If
            ' The company list and detail views are used as they are. Any other view is switched to
            ' the company list first.
            If Not m_oACTApp.CurrentView = ViewType.CompanyListView And Not m_oACTApp.CurrentView = ViewType.CompanyDetailView Then
                ' If the switch reports failure, pending window messages are processed and the
                ' view is read again. Only if it is still not the company list is the user asked to
                ' change it by hand, and no error is set.
                If m_oACTApp.ChangeCurrentView(ViewType.CompanyListView) = False Then
                    System.Windows.Forms.Application.DoEvents()
                    If Not m_oACTApp.CurrentView = ViewType.CompanyListView Then
                        ' MsgBox blocks until the user closes it; the window is then raised so the
                        ' user can change the view.
                        MsgBox(ACTApplicationRes.PleaseChangeToCompanyListView, MsgBoxStyle.Information)
                        Me.BringToFront()
                        Exit Sub
                    End If
                End If
            End If
            ' The list is shown only after the view check above succeeds or the view is already a
            ' company view.
            m_oACTApp.ShowCompanyList(GuidList)
            Me.BringToFront()
        Catch ex As Exception
            SetError(ACTApplicationRes.ErrorWhileCreatingCompanyList & vbCrLf & ex.Message)
        End Try
    End Sub

    Public Sub CreateGroupList(ByVal GuidList() As System.Guid)
        If Me.CreateRemotingObject = False Then Exit Sub
        Try
            If m_oACTApp.DatabaseIsOpen = False Then
                SetError(ACTApplicationRes.NoACTDatabaseOpen)
                Exit Sub
            End If
            ' The group list and detail views are used as they are. Any other view is switched to
            ' the group list, with the same retry and message as for companies.
            If Not m_oACTApp.CurrentView = ViewType.GroupListView And Not m_oACTApp.CurrentView = ViewType.GroupDetailView Then
                If m_oACTApp.ChangeCurrentView(ViewType.GroupListView) = False Then
                    System.Windows.Forms.Application.DoEvents()
                    If Not m_oACTApp.CurrentView = ViewType.GroupListView Then
                        MsgBox(ACTApplicationRes.PleaseChangeToGroupListView, MsgBoxStyle.Information)
                        Me.BringToFront()
                        Exit Sub
                    End If
                End If
            End If
            ' Reached only when the current view is a group view or the switch to the group list
            ' worked.
            m_oACTApp.ShowGroupList(GuidList)
            Me.BringToFront()
        Catch ex As Exception
            SetError(ACTApplicationRes.ErrorWhileCreatingGroupList & vbCrLf & ex.Message)
        End Try
    End Sub


#End Region


#Region "Private Methods"
    ''' <summary>
    ''' The WMI query runs first and returns only processes owned by the current Windows user. The
    ''' simple scan runs only when that path returned 0 and an error is set, which happens when
    ''' enumerating the WMI results throws. A plain no-match leaves the error clear, because
    ''' IsACTRunning and BringToFront clear it first.
    ''' </summary>
    Private Function GetACTProcessID() As Integer
        ' first try
        GetACTProcessID = GetProcesssID(cACTProccessQueryCondition, System.Environment.UserName)
        ' second try
        If GetACTProcessID = 0 AndAlso HasAnError Then
            ' The simple scan does not check the owner, so on a machine with several sessions it
            ' returns the first matching process of any user.
            GetACTProcessID = Me.GetProcesssIDSimple(cACTProccessNameList)
            If GetACTProcessID <> 0 Then
                ' GetProcesssIDSimple was successful
                ClearError()
            End If
        End If
    End Function


    ''' <summary>
    ''' Turns the found process id into a Process object and reads its name once as an access test.
    ''' Each failure shows a message box and returns Nothing.
    ''' </summary>
    Private Function GetACTProcess() As Process
        Dim iProzessID As Integer
        Dim sProzessName As String
        Dim objProcess As Process
        iProzessID = Me.GetACTProcessID
        If iProzessID = 0 Then Return Nothing
        Try
            objProcess = Process.GetProcessById(iProzessID)
        Catch ex As Exception
            MsgBox(String.Format("Fehler beim Zugriff auf Act!-Prozess mit der ID {0}.", iProzessID) & vbCrLf & ex.Message, MsgBoxStyle.Exclamation)
            Return Nothing
        End Try
        If objProcess Is Nothing Then
            MsgBox(String.Format("Der Act!-Prozess mit der ID {0} wurde nicht gefunden.", iProzessID), MsgBoxStyle.Exclamation)
            Return Nothing
        End If
        Try
            ' Reading ProcessName throws when this user may not query the process. The message
            ' then suggests adding the user to the Windows group for performance monitor users on
            ' a terminal server.
            sProzessName = objProcess.ProcessName ' test zugriffe, musste Administrator oder so weiter sein
        Catch ex As Exception
            MsgBox(String.Format("Fehler beim Zugriff auf den Act!-Prozess mit der ID {0}.", iProzessID) & vbCrLf & ex.Message & vbCrLf & vbCrLf & String.Format("Auf einem Terminal-Server kann es helfen, den Windows-Benutzer '{0}' der Windows-Benutzergruppe 'Systemmonitorbenutzer' hinzuzufügen.", System.Environment.UserName), MsgBoxStyle.Information)
            Return Nothing
        End Try
        Return objProcess
    End Function


    ''' <summary>
    ''' Returns the id of the first process whose executable file name occurs in ProcessNames, or 0.
    ''' Example: MainModule "C:\P\act8.exe" gives "act8.exe", which is found in the list, so that
    ''' process's id is returned.
    ''' </summary>
    Private Function GetProcesssIDSimple(ByVal ProcessNames As String) As Integer
        Dim aPro() As System.Diagnostics.Process
        Dim i As Integer
        Dim sPro As String
        Try
            aPro = System.Diagnostics.Process.GetProcesses
        Catch ex As Exception
            SetError("Es ist ein Fehler bei der Methode 'GetProcessIDSimple' aufgetreten." & vbCrLf & ex.Message)
            Return 0
        End Try
        For i = 0 To aPro.Length - 1
            Try
                sPro = aPro(i).MainModule.FileName
            Catch ex As Exception
                ' The main module of system and idle processes (or of one that has just ended)
                ' cannot be read: such a process is passed over.
                Continue For
            End Try
            ' Only the file name is compared, so the install folder makes no difference to the
            ' match.
            sPro = System.IO.Path.GetFileName(sPro) ' filename only
            If ProcessNames.ToLower.IndexOf(sPro.ToLower) >= 0 Then
                Return aPro(i).Id
            End If
        Next i
        Return 0
    End Function

    ''' <summary>
    ''' Runs a WQL query in the default namespace on the local machine. On failure it shows a
    ''' message box and returns Nothing, without setting the error state.
    ''' </summary>
    Private Function GetResultFromWMIQuery(ByVal WMIQuery As String) As ManagementObjectCollection
        Dim Connection As ConnectionOptions
        Dim Scope As ManagementScope
        Dim Query As ObjectQuery
        Dim Searcher As ManagementObjectSearcher
        Dim Result As Management.ManagementObjectCollection
        Try
            Connection = New ConnectionOptions
            Scope = New ManagementScope("\\localhost", Connection)
            Query = New ObjectQuery(WMIQuery)
            Searcher = New ManagementObjectSearcher(Scope, Query)
            ' By default the searcher returns at once and fetches results during enumeration, so
            ' query errors can surface later in the caller's For Each loop, which is wrapped in
            ' its own Try.
            Result = Searcher.Get()
            Return Result
        Catch ex As Exception
            MsgBox(String.Format("Es ist ein Fehler bei der WMI-Abfrage '{0}' aufgetreten.", WMIQuery) & vbCrLf & ex.Message, MsgBoxStyle.Exclamation)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the ProcessId of the first process matching the WHERE clause whose owner user name
    ''' equals UserName, ignoring case, or 0. Example: two act8.exe processes owned by userA and
    ''' userB, with UserName "USERB", give the second one's id.
    ''' </summary>
    Private Function GetProcesssID(ByVal sWhereClause As String, ByVal UserName As String) As Integer
        Dim colMProcesses As System.Management.ManagementObjectCollection
        Dim moMProcess As System.Management.ManagementObject
        ' GetOwner writes its output parameters back into this array: element 0 receives the user
        ' name and element 1 the domain.
        Dim sRueck(2) As String
        Dim AllWMIQuery As String = "select * from Win32_Process where {0}"
        colMProcesses = Me.GetResultFromWMIQuery(String.Format(AllWMIQuery, sWhereClause))
        If colMProcesses Is Nothing Then Return 0
        Try
            For Each moMProcess In colMProcesses
                Try
                    moMProcess.InvokeMethod("GetOwner", sRueck)
                Catch ex As Exception
                    MsgBox("Fehler bei Methode GetProcessID (GetOwner):" & vbCrLf & ex.Message, MsgBoxStyle.Exclamation)
                End Try
                ' Nulls are turned into empty strings so that ToLower below cannot fail.
                If (sRueck(0) Is Nothing) Then sRueck(0) = ""
                If (sRueck(1) Is Nothing) Then sRueck(1) = ""
                ' The Length check keeps an empty owner, left by a failed GetOwner, from matching.
                ' The domain is ignored.
                If sRueck(0).ToLower = UserName.ToLower And sRueck(0).Length > 0 Then
                    Return Convert.ToInt32(moMProcess.GetPropertyValue("ProcessId"))
                End If
            Next moMProcess
        Catch ex As Exception
            SetError("Es ist ein Fehler bei der Methode GetProcessID (colMProcesses) aufgetreten." & vbCrLf & ex.ToString & vbCrLf & "Query: " & String.Format(AllWMIQuery, sWhereClause))
        End Try
        Return 0
    End Function

    Private Function GetRemotingURL(ByVal RemotingName As String) As String
        ' A URL passed to the constructor always wins. Only an empty one leads to the lookup under
        ' HKEY_CURRENT_USER, for example
        ' SOFTWARE\DalraRel\Remoting\SybeVel.ACTRemote, value RemotingURL.
        If m_sRemotingURL.Length > 0 Then Return m_sRemotingURL
        Dim sKeyPath As String
        Dim sKeyValue As String
        Dim regkey As Microsoft.Win32.RegistryKey
        sKeyPath = String.Format(cACTRemoteRegistryKeyRemoteHostURL, RemotingName)
        sKeyValue = cACTRemoteRegistryValueRemoteHostURL
        regkey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(sKeyPath)
        ' A missing key or value yields an empty string, which CreateRemotingObject reports as a
        ' missing URL.
        If regkey Is Nothing Then Return String.Empty 'We can not change it, so I have to exit
        GetRemotingURL = CStr(regkey.GetValue(sKeyValue, String.Empty))
        regkey.Close()
    End Function

    ''' <summary>
    ''' Creates and checks the proxy once; later calls return True at once while it exists.
    ''' Activator.GetObject only builds a proxy and contacts no server, so reading Name is the first
    ''' real remote call and shows whether the server answers at this URL.
    ''' </summary>
    Private Function CreateRemotingObject() As Boolean
        If m_oACTApp IsNot Nothing Then Return True
        Dim sURL As String
        Dim sName As String
        Dim oObjectFactory As Object
        sURL = GetRemotingURL(cACTRemoteServerName)
        If sURL.Length = 0 Then
            SetError(ACTApplicationRes.ErrorUnableToGetTheURLForTheACTRemoteObject)
            Return False
        End If
        Try
            oObjectFactory = Activator.GetObject(GetType(DalraRel.ACTRemote.Remote.ACTApp), sURL)
        Catch ex As Exception
            SetError(ACTApplicationRes.ErrorUnableToCreateTheACTRemoteObjectX, "GetObject" & vbCrLf & ex.Message)
            Return False
        End Try
        Try
            m_oACTApp = DirectCast(oObjectFactory, DalraRel.ACTRemote.Remote.ACTApp)
        Catch ex As Exception
            SetError(ACTApplicationRes.ErrorUnableToCreateTheACTRemoteObjectX, "DirectCast" & vbCrLf & ex.Message)
            Return False
        End Try
        If m_oACTApp Is Nothing Then
            SetError(ACTApplicationRes.ErrorUnableToCreateTheACTRemoteObjectX, "NoACTApp")
            Return False
        End If
        Try
            sName = m_oACTApp.Name
        Catch ex As Exception
            ' Dropping the proxy makes the next public call try the whole creation again instead
            ' of reusing a proxy that does not respond.
            m_oACTApp = Nothing
            SetError(ACTApplicationRes.MsgPleaseValidateIfActDatabaseIsOpenAndACTRemoteIsActivated & vbCrLf & vbCrLf & String.Format(ACTApplicationRes.ErrorUnableToCreateTheACTRemoteObjectX, "NoName") & vbCrLf & ex.Message & vbCrLf & String.Format(ACTApplicationRes.MsgUsedURLIsX, sURL))
            Return False
        End Try
        ' Only a fresh creation clears the error state; the cached path at the top returns True
        ' without touching it.
        Me.ClearError()
        Return True
    End Function
#End Region

End Class
