Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Tcp
Imports System.Management
Imports System.Runtime.Remoting
Imports DalraRel.ACTRemote.Remote
Imports Microsoft.Win32

Namespace ActRemote

	Public Class RemotingHost
		Implements IHasErrorManager

		Private oErrorManager As IErrorManager
		Public ReadOnly Property ErrorManager() As IErrorManager Implements IHasErrorManager.ErrorManager
			Get
				Return oErrorManager
			End Get
		End Property

		''' <summary>
		''' Name des Remoting Objektes z.B. Connect, FormsManaher ...
		''' </summary>
		Private m_sRemotingName As String
		''' <summary>
		''' URL unter welcher das Remoting Objekt erreichbar ist
		''' </summary>
		Private m_sRemotingURL As String

		''' <summary>
		''' Der ServerChannel über welchen der Remoting Server erreichbar ist
		''' </summary>
		Private m_oServerChannel As TcpServerChannel

		''' <summary>
		''' Der Name des ServerChannels
		''' </summary>
		Private m_sServerChannelName As String

		''' <summary>
		''' Der ObjectName, unter welchem das Remoting Object erreichbar ist
		''' </summary>
		Private m_sRemotingServerObjectName As String

		''' <summary>
		''' Das Remoting Object selber
		''' </summary>
		Private m_oRemotingObject As ACTApp

		''' <summary>
		''' Die Object Referenz des gemarshalten Remoting Objects.
		''' </summary>
		Private m_oRemotingObjectRef As ObjRef

		Private Const sRegKeyBasis As String = "SOFTWARE\DalraRel\Remoting"
		Private Const sRegValueRemotingURL As String = "RemotingURL"

		''' <summary>
		''' Creates a new empty instance of this class.
		''' </summary>
		Public Sub New()
			Try
				'Create the error manager if not set only
				Try
					If oErrorManager Is Nothing Then oErrorManager = New ErrorManager("Class: " & Me.GetType.FullName)
				Catch ex As Exception
				End Try

				m_sRemotingName = String.Empty
				m_sRemotingURL = String.Empty
				m_oServerChannel = Nothing
				m_sServerChannelName = String.Empty
				m_sRemotingServerObjectName = String.Empty
				m_oRemotingObject = Nothing
				m_oRemotingObjectRef = Nothing
			Catch ex As Exception
				MSGlobal.ErrorMsgBox(ex)
			End Try
		End Sub

		Public Sub New(ByVal RemotingName As String, ByVal RemotingObject As ACTApp)
			'Run basic initialisation
			Me.New()
			Try
				m_sRemotingName = RemotingName
				m_oRemotingObject = RemotingObject
				m_sRemotingServerObjectName = String.Format("{0}_{1}", m_sRemotingName, FilteredUsername)
				m_sServerChannelName = String.Format("ServerChannel_{0}_{1}", m_sRemotingName, FilteredUsername)

			Catch ex As Exception
				MSGlobal.ErrorMsgBox(ex)
			End Try
		End Sub

		''' <summary>
		''' Aktiviert den Remoting Server auf einem Port, den das System wählt.
		''' </summary>
		Public Sub Activate()
			Activate(0)
		End Sub

		''' <summary>
		''' Aktiviert den Remoting Server auf dem angegebenen Port und bindet das Remoting Object an den Server.
		''' Ist kein Name oder kein Remoting Object gesetzt, so wird ein bestehendes Marshaling und ein
		''' bestehender ServerChannel wieder abgebaut.
		''' </summary>
		Public Sub Activate(ByVal lPortNumber As Integer)

			Try
				If String.IsNullOrEmpty(m_sRemotingName) Then
				ElseIf m_oRemotingObject Is Nothing Then
				Else
					Me.ErrorManager.ClearError()

					'---S1---------------------------------------------------------------------------------------------------------------------------------
					'Der ServerChannel liest die Nachrichten der Clients mit dem TypeFilterLevel Low: das RemotingObjekt nimmt nur einfache Werte
					'(String, Integer, Guid, Date, TimeSpan, Enum) entgegen und löst keine Events aus, Full (beliebige Objektgraphen) braucht es nicht.

					Dim oProv As New BinaryServerFormatterSinkProvider
					oProv.TypeFilterLevel = Runtime.Serialization.Formatters.TypeFilterLevel.Low
					'---E1---------------------------------------------------------------------------------------------------------------------------------


					'---S2---------------------------------------------------------------------------------------------------------------------------------
					'Create and register the Tcp ServerChannel

					Dim lErrorCount As Integer = 0
					While True
						Try
							Dim oChannelProperties As New System.Collections.Hashtable()
							oChannelProperties("name") = m_sServerChannelName
							oChannelProperties("port") = lPortNumber
							oChannelProperties("rejectRemoteRequests") = True
							m_oServerChannel = New TcpServerChannel(oChannelProperties, oProv)
							Exit While
						Catch ex As Exception
							lErrorCount += 1
							If lErrorCount >= 30 Then
								Me.ErrorManager.SetError(String.Format("Es ist ein Fehler beim Erstellen des TcpServerChannels für das Remoting-Objekt von '{0}' aufgetreten.", m_sRemotingName) & vbCrLf & vbCrLf & _
									ex.Message)
								Exit Sub
							Else
								Threading.Thread.Sleep(300)
							End If
						End Try
					End While

					'ensureSecurity bleibt False: die Clients verbinden ungesichert, und Monos TcpServerChannel lässt sich nicht sichern (RegisterChannel wirft).
					Try
						ChannelServices.RegisterChannel(m_oServerChannel, False)
					Catch ex As Exception
						Me.ErrorManager.SetError(String.Format("Es ist ein Fehler beim Registrieren des TcpServerChannels für das Remoting-Objekt von '{0}' aufgetreten.", m_sRemotingName) & vbCrLf & vbCrLf & _
							ex.Message)
						Exit Sub
					End Try
					'---E2---------------------------------------------------------------------------------------------------------------------------------

					'First of all we have to set the channel on the remoting object to whom it get's bound!
					Try
						m_oRemotingObjectRef = RemotingServices.Marshal(m_oRemotingObject, m_sRemotingServerObjectName)
					Catch ex As Exception
						Me.ErrorManager.SetError(String.Format("Es ist ein Fehler beim Marshaling für das Remoting-Objekt von '{0}' aufgetreten.", m_sRemotingName) & vbCrLf & vbCrLf & _
							ex.Message)
						Exit Sub
					End Try
					m_sRemotingURL = String.Format("{0}/{1}", m_oServerChannel.GetChannelUri, m_sRemotingServerObjectName)
					SetRemotingURLInRegistry()

					Exit Sub
				End If

                If Not m_oRemotingObjectRef Is Nothing Then
                    RemotingServices.Disconnect(m_oRemotingObject)
                    m_oRemotingObjectRef = Nothing
                End If

				If Not m_oServerChannel Is Nothing Then
					Dim srvChannel As IChannel = ChannelServices.GetChannel(m_sServerChannelName)
                    If Not srvChannel Is Nothing Then
                        Try
                            ChannelServices.UnregisterChannel(m_oServerChannel)
                        Catch ex As Exception
                        End Try
                    End If
                    m_oServerChannel = Nothing

                End If

			Catch ex As Exception
				MSGlobal.ErrorMsgBox(ex)
			End Try
		End Sub

		''' <summary>
		''' Der Server wird deaktiviert. Das Remoting Object steht nicht mehr zur Verfügung
		''' </summary>
		Public Sub Deactivate()
			Try
				If Me.IsActive Then
					If Not m_oRemotingObjectRef Is Nothing Then
						RemotingServices.Disconnect(m_oRemotingObject)
						m_oRemotingObjectRef = Nothing
					End If

					If Not m_oServerChannel Is Nothing Then
						Dim srvChannel As IChannel = ChannelServices.GetChannel(m_sServerChannelName)
						If Not srvChannel Is Nothing Then ChannelServices.UnregisterChannel(m_oServerChannel)
						m_oServerChannel = Nothing
					End If


				End If

			Catch ex As Exception
				MSGlobal.ErrorMsgBox(ex)
			End Try
		End Sub

		''' <summary>
		''' Erfragt, ob der Remoting Server aktiviert ist
		''' </summary>
		Public ReadOnly Property IsActive() As Boolean
			Get
				If m_sRemotingName.Length = 0 Then
					Return False
				End If
				If m_sServerChannelName.Length = 0 Then
					Return False
				End If
				If m_oRemotingObject Is Nothing Then
					Return False
				End If
				If m_oServerChannel Is Nothing Then
					Return False
				End If
				If ChannelServices.GetChannel(m_sServerChannelName) Is Nothing Then
					Return False
				End If
				If RemotingServices.GetObjectUri(m_oRemotingObject).Length = 0 Then
					Return False
				End If
				If m_oRemotingObjectRef Is Nothing Then
					Return False
				End If
				Return True
			End Get
		End Property

		Public ReadOnly Property URL() As String
			Get
				Return m_sRemotingURL
			End Get
		End Property

		Public ReadOnly Property Name() As String
			Get
				Return m_sRemotingName
			End Get
		End Property

		Public ReadOnly Property ServerChannelInfo() As String
			Get
				Dim sInfo As String = String.Empty
				If IsActive Then
					With m_oServerChannel
						sInfo &= "ServerChannel" & vbCrLf
						sInfo &= "Name: " & .ChannelName & vbCrLf
						sInfo &= "Data: " & .ChannelData.ToString() & vbCrLf
						sInfo &= "Priority: " & .ChannelPriority.ToString() & vbCrLf
						sInfo &= "Uri: " & .GetChannelUri() & vbCrLf
						Dim sChnlUri As String
						For Each sChnlUri In .GetUrlsForUri(.GetChannelUri())
							sInfo &= "Url: " & sChnlUri & vbCrLf
						Next
					End With
				End If
				Return sInfo
			End Get
		End Property

        Private Sub SetRemotingURLInRegistry()
            Try
                Dim subkey As Microsoft.Win32.RegistryKey
                Dim pluginKey As String = sRegKeyBasis & "\" & m_sRemotingName
                Try
                    subkey = Registry.CurrentUser.CreateSubKey(pluginKey)
                    subkey.SetValue(sRegValueRemotingURL, m_sRemotingURL)
                    subkey.Close()
                Catch ex As Exception
                    Me.ErrorManager.SetError(String.Format("Es konnte nicht der Wert '{0}' in der Registry unter 'HKCU\{1}\{2}' gesetzt werden.", m_sRemotingURL, pluginKey, sRegValueRemotingURL) & vbCrLf & vbCrLf & ex.Message)
                End Try
            Catch ex As Exception
                MSGlobal.ErrorMsgBox(ex)
            End Try
        End Sub

		Private Function FilteredUsername() As String
			Dim sAllowedCharacters As String = "abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ0123456789"
			Dim sResult As String = String.Empty
			For i As Integer = 0 To Environment.UserName.Length - 1
				If sAllowedCharacters.IndexOf(Environment.UserName(i)) >= 0 Then
					sResult &= Environment.UserName(i)
				End If
			Next

			Return sResult
		End Function

		Public Function GetRemotingURL() As String
			Dim pluginKey As String = sRegKeyBasis & "\" & m_sRemotingName

			Dim regSubKey As Microsoft.Win32.RegistryKey = Registry.CurrentUser.OpenSubKey(pluginKey)

			If regSubKey Is Nothing Then
				Return String.Empty
			Else
				GetRemotingURL = CType(regSubKey.GetValue(sRegValueRemotingURL, String.Empty), String)
				regSubKey.Close()
			End If

		End Function

	End Class

End Namespace
