' Serializable settings record with three arrays of tab page entries, one each for contacts,
' groups and companies, plus a role value. checkSettings reports whether any entry or any URL is
' Nothing. repairSettings replaces Nothing URLs with empty strings but leaves Nothing entries in
' place, so a check after a repair can still fail. Each tab page entry keeps its refresh type as a
' plain Integer.
Namespace OldConfig.BrowserTab
    <Serializable()> _
    Public Class clConfigBrowserTab
        Public TabPageSettingsContact() As clTabPageSetting
        Public TabPageSettingsGroup() As clTabPageSetting
        Public TabPageSettingsCompany() As clTabPageSetting
        Public configRole As Integer = 2

        ''' <summary>
        ''' Returns False at the first Nothing entry or Nothing URL in any array. Arrays that are
        ''' Nothing or empty count as valid, so a fresh instance passes. Example: a contact array
        ''' {A, Nothing} fails even when A is complete.
        ''' </summary>
        Public Function checkSettings() As Boolean
            Dim tabSetting As clTabPageSetting

            If TabPageSettingsContact IsNot Nothing Then
                For Each tabSetting In TabPageSettingsContact
                    If tabSetting Is Nothing Then
                        Return False
                    End If
                    If tabSetting.URL Is Nothing Then
                        Return False
                    End If
                Next
            End If
            If TabPageSettingsGroup IsNot Nothing Then
                For Each tabSetting In TabPageSettingsGroup
                    If tabSetting Is Nothing Then
                        Return False
                    End If
                    If tabSetting.URL Is Nothing Then
                        Return False
                    End If
                Next
            End If
            If TabPageSettingsCompany IsNot Nothing Then
                For Each tabSetting In TabPageSettingsCompany
                    If tabSetting Is Nothing Then
                        Return False
                    End If
                    If tabSetting.URL Is Nothing Then
                        Return False
                    End If
                Next
            End If
            Return True
        End Function

        ''' <summary>
        ''' Patches existing entries in place, turning a Nothing URL into an empty string. Nothing
        ''' entries are skipped, not removed, and the result is always True.
        ''' </summary>
        Public Function repairSettings() As Boolean
            Dim tabSetting As clTabPageSetting

            If TabPageSettingsContact IsNot Nothing Then
                For Each tabSetting In TabPageSettingsContact
                    If tabSetting IsNot Nothing Then
                        If tabSetting.URL Is Nothing Then
                            tabSetting.URL = String.Empty
                        End If
                    End If
                Next
            End If
            If TabPageSettingsGroup IsNot Nothing Then
                For Each tabSetting In TabPageSettingsGroup
                    If tabSetting IsNot Nothing Then
                        If tabSetting.URL Is Nothing Then
                            tabSetting.URL = String.Empty
                        End If
                    End If
                Next
            End If
            If TabPageSettingsCompany IsNot Nothing Then
                For Each tabSetting In TabPageSettingsCompany
                    If tabSetting IsNot Nothing Then
                        If tabSetting.URL Is Nothing Then
                            tabSetting.URL = String.Empty
                        End If
                    End If
                Next
            End If
            Return True
        End Function
    End Class

    ''' <summary>
    ''' One tab page: title, URL, refresh flag and type, encoding flag and enabled flag. The empty
    ''' constructor leaves URL as Nothing, which is exactly the state checkSettings rejects.
    ''' </summary>
    <Serializable()> _
    Public Class clTabPageSetting

        Public Title As String
        Public URL As String
        Public Refresh As Boolean
        ''' <summary>
        ''' Holds an enmRefreshType value as an Integer: refreshUrlAndPage is 0 and refreshOnlyPage
        ''' is 1.
        ''' </summary>
        Public refreshType As Integer = enmRefreshType.refreshUrlAndPage
        Public UTF8Encoding As Boolean
        Public Enabled As Boolean

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Copies the arguments as given. lRefreshType is not checked against enmRefreshType, and a
        ''' Nothing sURL gives an entry that checkSettings rejects until repairSettings runs.
        ''' </summary>
        Public Sub New(ByVal sTitle As String, ByVal sURL As String, ByVal bRefresh As Boolean, ByVal lRefreshType As Integer, ByVal bUTF8Encoding As Boolean, ByVal bEnabled As Boolean)
            Title = sTitle
            URL = sURL
            Refresh = bRefresh
            refreshType = lRefreshType
            UTF8Encoding = bUTF8Encoding
            Enabled = bEnabled
        End Sub

        Public Enum enmRefreshType
            refreshUrlAndPage
            refreshOnlyPage
        End Enum
    End Class
End Namespace
