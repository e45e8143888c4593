Option Strict Off
Option Explicit On

Imports System.Diagnostics

''' <summary>
''' Collects error text across calls. An empty string means no error, and each new error is
''' added below the earlier ones until ClearError empties it.
''' </summary>
Public Class BaseErrorMessage
	Private m_sErrorMessage As String = String.Empty
	
	Public ReadOnly Property ErrorMessage() As String
		Get
			Return m_sErrorMessage
		End Get
	End Property
	
	Public ReadOnly Property HasAnError() As Boolean
		Get
			HasAnError = (m_sErrorMessage.Length <> 0)
		End Get
	End Property
	
	''' <summary>
	''' Setzt eine neue Fehlermeldung.
	''' </summary>
	Public Sub SetError(ByVal Message As String)
		' Passes Nothing for Args, so braces in Message are kept as text and never read as
		' format placeholders.
		SetError(Nothing, Nothing, Message, Nothing)
	End Sub

	Public Sub SetError(ByVal Message As String, ByVal ParamArray Args() As Object)
		SetError(Nothing, Nothing, Message, Args)
	End Sub
	
	Public Sub SetError(ByVal CurrentException As Exception, ByVal Message As String, ByVal ParamArray Args() As Object)
		SetError(Nothing, CurrentException, Message, Args)
	End Sub
	
	Public Sub SetError(ByVal oSubError As BaseErrorMessage, ByVal Message As String, ByVal ParamArray Args() As Object)
		SetError(oSubError, Nothing, Message, Args)
	End Sub

       ''' <summary>
       ''' All other overloads end here. Class and method names are taken from two frames up, which
       ''' is the code that called the short overload. A direct call to this overload reports the
       ''' frame one level higher instead.
       ''' </summary>
       Public Sub SetError(ByVal oSubError As BaseErrorMessage, ByVal CurrentException As Exception, ByVal Message As String, ByVal ParamArray Args() As Object)
           Dim stackFrame As StackFrame

           stackFrame = New StackFrame(2)

           ' The Class line is written only for the first error. Later errors add only Method
           ' lines and text under it.
           If m_sErrorMessage = String.Empty Then
               m_sErrorMessage = "Class: " & stackFrame.GetMethod().ReflectedType.FullName
           End If
           m_sErrorMessage = m_sErrorMessage & vbCrLf & "Method: " & stackFrame.GetMethod().Name

           'si le message contient un parametre
           If Not Args Is Nothing Then
               ' An empty Args array leaves Message untouched, so braces are formatted only when
               ' arguments are given.
               If Args.Length = 0 Then
                   m_sErrorMessage = m_sErrorMessage & vbCrLf & Message
               Else
                   m_sErrorMessage = m_sErrorMessage & vbCrLf & String.Format(Message, Args)
               End If
           Else
               m_sErrorMessage = m_sErrorMessage & vbCrLf & Message
           End If

           'si l'erreur provient d'une exception (chercher a voir si on peut avoir le nom
           'de la méthode qui a souleve l'exception)
           If Not CurrentException Is Nothing Then
               m_sErrorMessage = m_sErrorMessage & vbCrLf & CurrentException.Message
           End If

           'au cas où c'est une subErreur
           If Not oSubError Is Nothing Then
               ' Adds the sub error's whole text, with its own Class and Method lines.
               If oSubError.ErrorMessage <> String.Empty Then
                   m_sErrorMessage = m_sErrorMessage & vbCrLf & oSubError.ErrorMessage
               End If
           End If
       End Sub

       ''' <summary>
       '''     Efface le message d'erreur
       ''' </summary>
       Public Sub ClearError()
           m_sErrorMessage = String.Empty
       End Sub

       Public Sub WriteErrorToEventLog(ByVal appName As String, ByVal eltType As System.Diagnostics.EventLogEntryType)
           Dim sMessage As String
           Dim oLogApp As EventLog = Nothing

           'text qui sera ecrit dans le fichier log
           sMessage = appName & vbCrLf & m_sErrorMessage

           'on essaye d'ecrire dans le fichier log, si on n'arrive pas -> affichage du message d'erreur
           Try
               'initialisations necessaires
               oLogApp = New EventLog("")
               oLogApp.Source = appName

               'ecriture dans le fichier log
               oLogApp.WriteEntry(sMessage, eltType)
           Catch ex As Exception
               ' Any failure while writing is shown in a message box instead of being raised, so
               ' the call waits until the box is closed.
               MsgBox(ex.ToString)
           Finally
               If Not oLogApp Is Nothing Then
                   oLogApp.Dispose()
               End If
           End Try
           End Sub
End Class
