' Turns text commands with string parameters into calls on a remote ACT application object reached
' through .NET Remoting. It also reads and writes string values under one fixed registry key.
' DoCommand1 and DoCommand2 lower-case the command and dispatch it to a Try helper. Show commands
' first parse a string of concatenated GUIDs into a deduplicated array, while lookup commands pass
' the field name and value straight through. All remote work goes through m_oACTRemote, which
' TryCreateACTRemote creates lazily and resets when a liveness check fails. Failures are reported
' through the inherited error text rather than thrown, and each public member clears that text
' first, so callers should check HasAnError after each call.
Option Explicit On
Option Infer Off
Option Strict On

Imports Act.Framework.MutableEntities
Imports System.Configuration.Assemblies
Imports Microsoft
Imports Microsoft.Win32

Public Class ACTApp
    Inherits BaseErrorHandling

    ''' <summary>
    ''' In ACTRemote mode calls go through the remoting proxy. In ACTApp mode the given object is
    ''' stored, but no member here calls it, so every command in that mode falls into an empty Case
    ''' Else branch.
    ''' </summary>
    Private Enum ACTAppMode
        ACTApp
        ACTRemote
    End Enum

    Private m_lMode As ACTAppMode
    Private m_oACTApp As Object
    ''' <summary>
    ''' Stays Nothing until TryCreateACTRemote succeeds, and is set back to Nothing when the
    ''' liveness check fails, so the next call builds a new proxy.
    ''' </summary>
    Private m_oACTRemote As DalraRel.ACTRemote.Remote.ACTApp

    ''' <summary>
    ''' Selects remote mode without a proxy; the proxy is created on the first property read or
    ''' command.
    ''' </summary>
    Public Sub New()
        m_lMode = ACTAppMode.ACTRemote
        m_oACTRemote = Nothing
        m_oACTApp = Nothing
    End Sub

    Public Sub New(ByVal ActApp As Object)

        'Checks the type of the given object and sets the Mode
        Dim sACTAppType As String = ActApp.GetType.ToString
        ' Matches on the runtime type's full name string, so only that exact type selects remote
        ' mode and any other object is kept as a plain object. A Nothing argument throws a
        ' NullReferenceException at GetType above.
        Select Case sACTAppType
            Case "DalraRel.ACTRemote.Remote.ACTApp"
                m_lMode = ACTAppMode.ACTRemote
                m_oACTApp = Nothing
                m_oACTRemote = DirectCast(ActApp, ACTRemote.Remote.ACTApp)
            Case Else
                m_lMode = ACTAppMode.ACTApp
                m_oACTApp = ActApp
                m_oACTRemote = Nothing
        End Select
    End Sub

    ''' <summary>
    ''' Returns an empty string outside remote mode, or when the proxy cannot be made; in that case
    ''' ErrorMessage explains why.
    ''' </summary>
    Public ReadOnly Property CurrentDatabase() As String
        Get
            ClearError()
            Select Case m_lMode
                Case ACTAppMode.ACTRemote
                    If TryCreateACTRemote() = True Then
                        Return m_oACTRemote.CurrentDatabase
                    Else
                        Return String.Empty
                    End If
                Case Else
                    Return String.Empty
            End Select
        End Get
    End Property

    Public ReadOnly Property IsLoggedOn() As Boolean
        Get
            ClearError()
            Select Case m_lMode
                Case ACTAppMode.ACTRemote
                    ' True only when the proxy is reachable and both the current user and the
                    ' current database are non-empty. AndAlso skips reading both properties when
                    ' proxy creation fails.
                    If TryCreateACTRemote() = True _
                    AndAlso (m_oACTRemote.CurrentUser <> String.Empty _
                    And m_oACTRemote.CurrentDatabase <> String.Empty) Then
                        Return True
                    Else
                        Return False
                    End If
                Case Else
                    Return False
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Returns the registry value for the get-registry command and an empty string for every other
    ''' command. Failures leave text in ErrorMessage instead of throwing. Exceptions that reach the
    ''' Catch are shown in a message box and are not recorded as an error.
    ''' </summary>
    Public Function DoCommand1(ByVal sCommand As String, ByVal sParamater1 As String) As String
        Dim aGuid As Guid() = Nothing
        Dim sReturn As String = String.Empty
        ClearError()
        Try
            ' The resource command names must be lower-case to match after ToLower. A Nothing
            ' command throws here and ends in the Catch.
            Select Case sCommand.ToLower
                ' The single and list variants share a branch because the parameter may hold one
                ' GUID or several concatenated GUIDs.
                Case ResIECom.cmdShowContact, ResIECom.cmdShowContactList
                    If Not TryGetGuidArrayFromGuidString(sParamater1, aGuid) Then
                        ' Exit Try keeps the error text set by the helper and falls through to the
                        ' Return.
                        Exit Try
                    End If
                    If Not TryShowContacts(aGuid) Then
                        Exit Try
                    End If

                Case ResIECom.cmdShowCompany, ResIECom.cmdShowCompanyList
                    If Not TryGetGuidArrayFromGuidString(sParamater1, aGuid) Then
                        Exit Try
                    End If
                    If Not TryShowCompanies(aGuid) Then
                        Exit Try
                    End If

                Case ResIECom.cmdShowGroup, ResIECom.cmdShowGroupList
                    If Not TryGetGuidArrayFromGuidString(sParamater1, aGuid) Then
                        Exit Try
                    End If
                    If Not TryShowGroups(aGuid) Then
                        Exit Try
                    End If

                Case ResIECom.cmdShowOpportunity, ResIECom.cmdShowOpportunityList
                    If Not TryGetGuidArrayFromGuidString(sParamater1, aGuid) Then
                        Exit Try
                    End If
                    If Not TryShowOpportunities(aGuid) Then
                        Exit Try
                    End If

                Case ResIECom.cmdGetKIRegistryValue
                    ' Only the value name comes from the caller; the key path is fixed under the
                    ' current user hive.
                    If Not TryGetRegistryValue("HKEY_CURRENT_USER\Software\DalraRel\KundenInfo4\Values", sParamater1, sReturn) Then
                        Exit Try
                    End If

                Case Else
                    SetError(ResIECom.errUnknownCommandX, sCommand)
            End Select

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

        Return sReturn
    End Function

    ''' <summary>
    ''' sReturn is never assigned, so the result is always an empty string, and callers must judge
    ''' success by HasAnError.
    ''' </summary>
    Public Function DoCommand2(ByVal sCommand As String, ByVal sParamater1 As String, ByVal sParameter2 As String) As String
        ClearError()
        Dim sReturn As String = String.Empty
        Try
            Select Case sCommand.ToLower
                Case ResIECom.cmdLookupContacts
                    If Not TryLookupContacts(sParamater1, sParameter2) Then
                        Exit Try
                    End If

                Case ResIECom.cmdLookupCompanies
                    If Not TryLookupCompanies(sParamater1, sParameter2) Then
                        Exit Try
                    End If

                Case ResIECom.cmdLookupGroups
                    If Not TryLookupGroups(sParamater1, sParameter2) Then
                        Exit Try
                    End If

                Case ResIECom.cmdLookupOpportunities
                    If Not TryLookupOpportunities(sParamater1, sParameter2) Then
                        Exit Try
                    End If

                Case ResIECom.cmdSetKIRegistryValue
                    ' Registry.SetValue creates the key if it is missing, and writes parameter 2
                    ' as a string value named by parameter 1.
                    If Not TrySetRegistryValue("HKEY_CURRENT_USER\Software\DalraRel\KundenInfo4\Values", sParamater1, sParameter2) Then
                        Exit Try
                    End If

                Case Else
                    SetError(ResIECom.errUnknownCommandX, sCommand)

            End Select
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try


        Return sReturn
    End Function

    ''' <summary>
    ''' Fills aGuid only on success. Accepts one braced GUID, or one or more 36-character GUIDs
    ''' joined with no separator. Fails, with an error set, on empty input, a bad length or any
    ''' segment that Guid cannot parse.
    ''' </summary>
    Private Function TryGetGuidArrayFromGuidString(ByVal Guids As String, ByRef aGuid() As Guid) As Boolean
        Dim lPos As Integer
        Dim lPos2 As Integer
        Dim lCount As Integer
        Dim bAlreadyExists As Boolean
        Dim oGuid As Guid
        Dim oList As List(Of Guid)
        Dim sSource As String = String.Empty
        TryGetGuidArrayFromGuidString = False
        ClearError()
        If String.IsNullOrEmpty(Guids) Then
            SetError(ResIECom.errNoGuidsInString)
        Else
            'Handles a guid string enclosed in "{" and "}". We remove them in this case
            If Guids.Length = 38 AndAlso (Guids(0) = "{"c And Guids(37) = "}"c) Then
                Guids = Guids.Substring(1, 36)
            End If
            'The length of the Guids string should be a multiplicate of 36. 
            'A guid has the form xxxxxxxx-xxxx-xxxx-xxxx-xxxxxxxxxxxx and is exact 36 characters.
            If Not Guids.Length Mod 36 = 0 Then
                SetError(ResIECom.errBadLengthOfGUIDString)
            Else
                ' For example, 72 characters give 72 \ 36 = 2 segments, at offsets 0 and 36.
                lCount = Guids.Length \ 36
                oList = New List(Of System.Guid)
                'Tries to create the array of Guids out of the GuidsString
                For lPos = 0 To lCount - 1 Step 1
                    Try
                        sSource = Guids.Substring(lPos * 36, 36)
                        oGuid = New Guid(sSource)
                    Catch ex As Exception
                        ' The position is reported 1-based, and aGuid is left untouched on this
                        ' failure.
                        SetError(ex, ResIECom.errNoGUIDXinPositionY, sSource, lPos + 1)
                        Exit Function
                    End Try
                    ' The linear scan keeps the first occurrence and the input order, so the
                    ' sequence A, B, A yields A, B.
                    bAlreadyExists = False
                    For lPos2 = 0 To oList.Count - 1 Step 1
                        If oList(lPos2) = oGuid Then
                            bAlreadyExists = True
                            Exit For
                        End If
                    Next
                    If Not bAlreadyExists Then
                        oList.Add(oGuid)
                    End If
                Next
                Try
                    ' The list holds at least one GUID here, because the length is a non-zero
                    ' multiple of 36.
                    ReDim aGuid(oList.Count - 1)
                    oList.CopyTo(aGuid)
                Catch ex As Exception
                    SetError(ex, "Unable to copy list of guids to array of guids.")
                    Exit Function
                End Try
                TryGetGuidArrayFromGuidString = True
            End If
        End If
    End Function

    ''' <summary>
    ''' In remote mode this succeeds only when the proxy is ready and the remote object reports no
    ''' error after the call; the remote error text is copied into this object's. Outside remote
    ''' mode it returns False without setting an error.
    ''' </summary>
    Private Function TryShowContacts(ByVal aGuid As Guid()) As Boolean
        TryShowContacts = False
        Select Case m_lMode
            Case ACTAppMode.ACTRemote
                If TryCreateACTRemote() Then
                    m_oACTRemote.ShowContactList(aGuid)
                    If m_oACTRemote.HasAnError Then
                        SetError(m_oACTRemote.ErrorMessage)
                    Else
                        TryShowContacts = True
                    End If
                End If
            Case Else
        End Select
    End Function

    ''' <summary>
    ''' Outside remote mode the empty Case Else lets the function return True without doing
    ''' anything. The group, opportunity and four lookup helpers below follow this same structure.
    ''' </summary>
    Private Function TryShowCompanies(ByVal aGuid As Guid()) As Boolean

        TryShowCompanies = False
        Select Case m_lMode
            Case ACTAppMode.ACTRemote
                If Not TryCreateACTRemote() Then
                    Exit Function
                End If
                m_oACTRemote.ShowCompanyList(aGuid)
                If m_oACTRemote.HasAnError Then
                    SetError(m_oACTRemote.ErrorMessage)
                    Exit Function
                End If
            Case Else
        End Select
        TryShowCompanies = True
    End Function

    Private Function TryShowGroups(aGuid As Guid()) As Boolean
        TryShowGroups = False
        Select Case m_lMode
            Case ACTAppMode.ACTRemote
                If Not TryCreateACTRemote() Then
                    Exit Function
                End If
                m_oACTRemote.ShowGroupList(aGuid)
                If m_oACTRemote.HasAnError Then
                    SetError(m_oACTRemote.ErrorMessage)
                    Exit Function
                End If
            Case Else
        End Select
        TryShowGroups = True
    End Function

    Private Function TryShowOpportunities(aGuid As Guid()) As Boolean
        TryShowOpportunities = False
        Select Case m_lMode
            Case ACTAppMode.ACTRemote
                If Not TryCreateACTRemote() Then
                    Exit Function
                End If
                m_oACTRemote.ShowOpportunityList(aGuid)
                If m_oACTRemote.HasAnError Then
                    SetError(m_oACTRemote.ErrorMessage)
                    Exit Function
                End If
            Case Else
        End Select
        TryShowOpportunities = True
    End Function

    ''' <summary>
    ''' Passes the field name and lookup value on unchanged; no validation happens on this side.
    ''' </summary>
    Private Function TryLookupContacts(ByVal sFieldName As String, ByVal sLookupValue As String) As Boolean
        TryLookupContacts = False
        Select Case m_lMode
            Case ACTAppMode.ACTRemote
                If Not TryCreateACTRemote() Then
                    Exit Function
                End If
                m_oACTRemote.LookupContacts(sFieldName, sLookupValue)
                If m_oACTRemote.HasAnError Then
                    SetError(m_oACTRemote.ErrorMessage)
                    Exit Function
                End If
            Case Else
        End Select
        TryLookupContacts = True
    End Function

    Private Function TryLookupCompanies(ByVal sFieldName As String, ByVal sLookupValue As String) As Boolean
        TryLookupCompanies = False
        Select Case m_lMode
            Case ACTAppMode.ACTRemote
                If Not TryCreateACTRemote() Then
                    Exit Function
                End If
                m_oACTRemote.LookupCompanies(sFieldName, sLookupValue)
                If m_oACTRemote.HasAnError Then
                    SetError(m_oACTRemote.ErrorMessage)
                    Exit Function
                End If
            Case Else
        End Select
        TryLookupCompanies = True
    End Function

    Private Function TryLookupGroups(ByVal sFieldName As String, ByVal sLookupValue As String) As Boolean
        TryLookupGroups = False
        Select Case m_lMode
            Case ACTAppMode.ACTRemote
                If Not TryCreateACTRemote() Then
                    Exit Function
                End If
                m_oACTRemote.LookupGroups(sFieldName, sLookupValue)
                If m_oACTRemote.HasAnError Then
                    SetError(m_oACTRemote.ErrorMessage)
                    Exit Function
                End If
            Case Else
        End Select
        TryLookupGroups = True
    End Function

    Private Function TryLookupOpportunities(ByVal sFieldName As String, ByVal sLookupValue As String) As Boolean
        TryLookupOpportunities = False
        Select Case m_lMode
            Case ACTAppMode.ACTRemote
                If Not TryCreateACTRemote() Then
                    Exit Function
                End If
                m_oACTRemote.LookupOpportunities(sFieldName, sLookupValue)
                If m_oACTRemote.HasAnError Then
                    SetError(m_oACTRemote.ErrorMessage)
                    Exit Function
                End If
            Case Else
        End Select
        TryLookupOpportunities = True
    End Function

    ''' <summary>
    ''' Finds the first descriptor whose DisplayName equals sFieldName, ignoring case. An empty name
    ''' or no match returns False with an error. A Nothing descriptor array would throw in the loop.
    ''' </summary>
    Private Function TryGetFieldDescriptor(ByVal sFieldName As String, _
        ByVal oFieldDescriptors() As MutableEntityFieldDescriptor, _
        ByRef oFieldDescriptor As MutableEntityFieldDescriptor) As Boolean
        Dim lFD As Integer
        TryGetFieldDescriptor = False
        oFieldDescriptor = Nothing
        If String.IsNullOrEmpty(sFieldName) Then
            SetError(ResIECom.errMissingFieldName)
        Else
            For lFD = 0 To oFieldDescriptors.Length - 1 Step 1
                If String.Compare(oFieldDescriptors(lFD).DisplayName, sFieldName, True) = 0 Then
                    oFieldDescriptor = oFieldDescriptors(lFD)
                    Exit For
                End If
            Next
            If oFieldDescriptor Is Nothing Then
                SetError(ResIECom.errUnableToFindFieldX, sFieldName)
            Else
                TryGetFieldDescriptor = True
            End If
        End If
    End Function

    Private Function TryGetRegistryValue(ByVal RegistryPath As String, ByVal RegistryValueName As String, ByRef ReturnValue As String) As Boolean
        TryGetRegistryValue = False
        ReturnValue = String.Empty
        Try
            ' GetValue returns the empty default when the value name is missing. It returns
            ' Nothing when the key is missing, and ToString on Nothing throws, which the Catch
            ' turns into an error.
            ReturnValue = Registry.GetValue(RegistryPath, RegistryValueName, String.Empty).ToString()
        Catch ex As Exception
            SetError(ex.Message)
            Exit Function
        End Try
        TryGetRegistryValue = True
    End Function

    Private Function TrySetRegistryValue(ByVal RegistryPath As String, ByVal RegistryValueName As String, ByVal Value As String) As Boolean
        TrySetRegistryValue = False
        Try
            Registry.SetValue(RegistryPath, RegistryValueName, Value, RegistryValueKind.String)
        Catch ex As Exception
            SetError(ex.Message)
            Exit Function
        End Try
        TrySetRegistryValue = True
    End Function

    ''' <summary>
    ''' Reuses an existing proxy. Otherwise it reads the URL from the registry and builds a new
    ''' proxy. In both cases it then proves the server responds by reading Name before returning
    ''' True.
    ''' </summary>
    Private Function TryCreateACTRemote() As Boolean
        Dim oActRemote As Object
        Dim sUrl As String = String.Empty
        Dim sName As String
        TryCreateACTRemote = False
        If m_oACTRemote Is Nothing Then
            sUrl = GetRemotingURL(ResIECom.constACTRemoteServerName)
            If String.IsNullOrEmpty(sUrl) Then
                SetError(ResIECom.errUnableToGetTheURLForTheACTRemoteObject)
                Exit Function
            Else
                Try
                    ' GetObject only builds a proxy from the URL without contacting the server,
                    ' which is why success here is not enough and Name is read below.
                    oActRemote = Activator.GetObject(GetType(ACTRemote.Remote.ACTApp), sUrl)
                Catch ex As Exception
                    SetError(ex, ResIECom.errUnableToCreateTheACTRemoteObjectX, "GetObject")
                    Exit Function
                End Try
                Try
                    m_oACTRemote = DirectCast(oActRemote, ACTRemote.Remote.ACTApp)
                Catch ex As Exception
                    SetError(ex, ResIECom.errUnableToCreateTheACTRemoteObjectX, "DirectCast")
                    Exit Function
                End Try
                If m_oACTRemote Is Nothing Then
                    SetError(ResIECom.errUnableToCreateTheACTRemoteObjectX, "NoACTApp")
                    Exit Function
                End If
            End If
        End If
        Try 'Validates if ACTRemote is running and has registered
            ' This is the first real remote call. On failure the proxy is dropped, so the next
            ' attempt reconnects instead of reusing a dead proxy.
            sName = m_oACTRemote.Name
        Catch ex As Exception
            m_oACTRemote = Nothing
            ' sUrl is still empty when the proxy existed before this call, so in that case the URL
            ' line of the message shows nothing.
            SetError(ResIECom.msgPleaseValidateIfActDatabaseIsOpenAndACTRemoteIsActivated & vbNewLine & vbNewLine & _
                     String.Format(ResIECom.errUnableToCreateTheACTRemoteObjectX, "NoName") & vbNewLine & _
                     ex.Message & vbNewLine & _
                     String.Format(ResIECom.msgUsedURLIsX, sUrl))
            Exit Function
        End Try

        TryCreateACTRemote = True
    End Function

    ''' <summary>
    ''' Opens a key under the current user hive, whose path is built from a resource template and
    ''' RemotingName, and reads the URL value from it. A missing key or a missing value both give an
    ''' empty string, which TryCreateACTRemote treats as an error.
    ''' </summary>
    Private Function GetRemotingURL(ByVal RemotingName As String) As String
        Dim sRegKey As String
        Dim sRegUrlValue As String
        Dim oReg As RegistryKey
        sRegKey = String.Format(ResIECom.constACTRemoteRegistryKeyRemoteHostUrlX, RemotingName)
        sRegUrlValue = ResIECom.constACTRemoteRegistryValueRemoteHostURL
        oReg = Registry.CurrentUser.OpenSubKey(sRegKey)
        If Not oReg Is Nothing Then
            GetRemotingURL = CStr(oReg.GetValue(sRegUrlValue, String.Empty))
            oReg.Close()
        Else
            Return String.Empty
        End If
    End Function

End Class
