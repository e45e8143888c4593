' Defines the root settings object for the plugin's add-ons, saved as one XML file with
' XmlSerializer. It nests each add-on's own config, an enabled flag with a role value per add-on,
' default form sizes, and helper classes for menu keys and search history. Save writes the whole
' object graph and Load rebuilds it. checkConfigs can be called after loading to validate the
' browser tab part.
Imports System.Configuration
Imports System.IO
Imports Act.Shared.Config
Imports Act.Shared.Utilities
Imports System.Xml.Serialization

Namespace OldConfig

    <Serializable()> Public Class clConfiguration

        'Config für AutoNum2
        Public conf_AutoNum As New AutoNum2.clConfigAutoNum2

        'Config für SchnellSuche5
        Public conf_SchnellSuche As New SchnellSuche5.clConfigSchnellSuche5

        'Config für ACTBrowserTab
        Public conf_BrowserTab As New BrowserTab.clConfigBrowserTab

        'Config von ACTReplace
        Public conf_ACTReplace As New ACTReplace2.clConfigACTReplace2

        'Config von ACTRemote
        Public conf_ACTRemote As New ACTRemote.clConfigACTRemote

        'Config für Addons settings
        <Serializable()> Public Class clAddonSettings
            Public enabled As Boolean = False
            ''' <summary>
            ''' Stores the role as its integer enum value. The default 2 matches
            ''' clRoles.enmRoles.Standard.
            ''' </summary>
            Public changeRole As Integer = 2
        End Class

        'Config für Whether the Addon is enabled and allowed to change the Roles
        Public asSchnellSuche As New clAddonSettings With {.changeRole = clRoles.enmRoles.Browse}
        ''' <summary>
        ''' Each add-on overrides the default role. For example, Browse is stored as 4 and Manager
        ''' as 1.
        ''' </summary>
        Public asAutoNum As New clAddonSettings With {.changeRole = clRoles.enmRoles.Standard}
        Public asACTPlus As New clAddonSettings With {.changeRole = clRoles.enmRoles.Browse}
        Public asBrowserTab As New clAddonSettings With {.changeRole = clRoles.enmRoles.Standard}
        Public asACTReplace As New clAddonSettings With {.changeRole = clRoles.enmRoles.Manager}
        Public asACTRemote As New clAddonSettings With {.changeRole = clRoles.enmRoles.Browse}

        'Hauptformular
        Public ConfigFormWidth As Int32 = 534
        Public ConfigFormHeight As Int32 = 584

        '-----------------------------
        <Serializable()> Public Class clMenuSettings

            Public ShortcutKeys() As System.Windows.Forms.Keys

        End Class

        '-----------------------------
        'History der Suchbegriffe
        <Serializable()> Public Class clHistory

            ''' <summary>
            ''' Ten fixed slots, newest first. Unused slots stay Nothing.
            ''' </summary>
            Public History(9) As String

            Public Sub AddHistory(ByVal sText As String)

                Dim x As Int32 = 0
                ' Stops at the first slot holding sText, or at the last slot when sText is absent.
                Do Until History(x) = sText Or x = (History.Length - 1)
                    x += 1
                Loop
                ' Moves the slots above x down by one, which overwrites the old copy or, when
                ' sText was not found, drops the entry in slot 9. For example, re-adding the term
                ' in slot 3 moves slots 0 to 2 into slots 1 to 3.
                For i As Int32 = (x - 1) To 0 Step -1
                    History(i + 1) = History(i)
                Next

                History(0) = sText

            End Sub

        End Class

#Region "Instance"

        Public Sub Save(ByVal sPath As String)

            Dim xSerializer As XmlSerializer
            Dim TextWriter As StreamWriter = Nothing
            Dim dirInfo As DirectoryInfo

            Try

                'check if directory exists
                dirInfo = Directory.GetParent(sPath)
                ' The parent folder is created first, because StreamWriter does not create missing
                ' directories.
                If Not dirInfo.Exists Then
                    dirInfo.Create()

                End If

                xSerializer = New XmlSerializer(GetType(clConfiguration))
                TextWriter = New StreamWriter(sPath)
                xSerializer.Serialize(TextWriter, Me)

            Catch ex As Exception
                ' Any failure is rethrown with the path in a German message and the original
                ' exception as the inner exception. Finally still closes the writer.
                Throw New Exception("Die Konfigurations Datei '" & sPath & "' konnte nicht gespeichert werden.", ex)
            Finally

                If Not TextWriter Is Nothing Then
                    TextWriter.Close()
                End If

            End Try

        End Sub

        Public Shared Function Load(ByVal sPath As String) As clConfiguration

            Dim xSerializer As XmlSerializer
            Dim TextReader As StreamReader = Nothing
            Dim xConfig As clConfiguration

            Try

                ' A missing file returns Nothing instead of raising an error, so callers must
                ' check for Nothing and build defaults themselves.
                If Not File.Exists(sPath) Then Return Nothing

                xSerializer = New XmlSerializer(GetType(clConfiguration))
                TextReader = New StreamReader(sPath)
                xConfig = CType(xSerializer.Deserialize(TextReader), clConfiguration)

                Return xConfig

            Catch ex As Exception
                Throw New Exception("Die Konfigurationsdatei '" & sPath & "' konnte nicht geladen werden.", ex)
            Finally

                If TextReader IsNot Nothing Then
                    TextReader.Close()
                End If

            End Try

        End Function

        ''' <summary>
        ''' XmlSerializer needs this public parameterless constructor to create the object when
        ''' loading.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Function checkConfigs() As Boolean
            ' This function checks if the current Configuration is correct

            If Not Me.conf_BrowserTab.checkSettings Then
                ' A repair counts only if the settings pass the check again. Otherwise the browser
                ' tab config is reset to defaults. In both cases False reports that the config was
                ' invalid as stored.
                If Not Me.conf_BrowserTab.repairSettings OrElse Not Me.conf_BrowserTab.checkSettings Then
                    Me.conf_BrowserTab = New BrowserTab.clConfigBrowserTab
                End If
                Return False
            End If
            Return True
        End Function

#End Region

    End Class

End Namespace
