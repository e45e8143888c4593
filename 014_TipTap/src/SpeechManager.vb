Option Strict Off
Option Explicit On

Imports System.Reflection

Public Class SpeechManager
    Inherits BaseErrorMessage
    ' The text-to-speech library System.Speech is loaded at runtime by reflection,
    ' so that the program still runs where the assembly is missing.
    Private m_oAssembly As Reflection.Assembly
    ''' <summary>
    ''' Handed unchanged to the synthesizer's Rate, which System.Speech accepts from -10 to 10.
    ''' </summary>
    Private m_lRate As Integer = 0
    ''' <summary>
    ''' Handed unchanged to the synthesizer's Volume, whose range in System.Speech is 0 to 100.
    ''' </summary>
    Private m_lVolume As Integer = 80

    Public Property Rate() As Integer
        Get
            Rate = Me.m_lRate
        End Get
        Set(ByVal Value As Integer)
            m_lRate = Value
        End Set
    End Property


    Public Property Volume() As Integer
        Get
            Volume = Me.m_lVolume
        End Get
        Set(ByVal Value As Integer)
            m_lVolume = Value
        End Set
    End Property

    ''' <summary>
    ''' The assembly is loaded once and cached, so the version check runs only until a load
    ''' succeeds. A new synthesizer is created on every call. True means speech was started, not
    ''' that it has finished.
    ''' </summary>
    Public Function TryText2Speech(ByVal Text As String) As Boolean

        ClearError()

        If (m_oAssembly Is Nothing) Then
            ' The runtime major version picks the assembly: 2 or 3 load System.Speech 3.0, since
            ' .NET Framework 3.0 and 3.5 still report runtime 2; 4 loads 4.0; 1 and every other
            ' version stop with an error.
            Select Case System.Environment.Version.Major
                Case 1
                    SetError(SpeechRes.errNoSpeechAssemblyForDotNetFrameworkVersionX, System.Environment.Version.Major)
                    Return False
                Case 2, 3
                    Try
                        m_oAssembly = System.Reflection.Assembly.Load("System.Speech, Version=3.0.0.0, Culture=neutral, PublicKeyToken=31bf3856ad364e35")
                    Catch ex As Exception
                        SetError(ex, SpeechRes.errUnableToLoadSpeechAssemblyForDotNetFrameworkVersionX, System.Environment.Version.Major)
                        Return False
                    End Try
                Case 4
                    Try
                        m_oAssembly = System.Reflection.Assembly.Load("System.Speech, Version=4.0.0.0, Culture=neutral, PublicKeyToken=31bf3856ad364e35")
                    Catch ex As Exception
                        SetError(ex, SpeechRes.errUnableToLoadSpeechAssemblyForDotNetFrameworkVersionX, System.Environment.Version.Major)
                        Return False
                    End Try
                Case Else
                    SetError(SpeechRes.errNoSupportForDotNETFrameworkVersionX, System.Environment.Version.Major)
                    Return False
            End Select
        End If

        Dim s_ClassName As String = "System.Speech.Synthesis.SpeechSynthesizer"
        ' Passing False makes GetType return Nothing instead of throwing, which the check below
        ' handles.
        Dim ot_SpeechSynthesizerKlass As Type = m_oAssembly.GetType(s_ClassName, False)
        If ot_SpeechSynthesizerKlass Is Nothing Then
            SetError(SpeechRes.errUnableToGetKlassX, s_ClassName)
            Return False
        End If

        Dim i_SpeechSynthesizerInstance As Object = Activator.CreateInstance(ot_SpeechSynthesizerKlass)
        If i_SpeechSynthesizerInstance Is Nothing Then
            SetError(SpeechRes.errAnErrorOccurredWhileSendingTextXToSpeechSynthesizer, s_ClassName)
            Return False
        End If

        Dim s_PropertyName As String = "Volume"
        Dim op_VolumeProperty As Reflection.PropertyInfo = ot_SpeechSynthesizerKlass.GetProperty(s_PropertyName)
        If (op_VolumeProperty Is Nothing) Then
            SetError(SpeechRes.errUnableToGetPropertyX, s_PropertyName)
            Return False
        End If
        ' The value is set late-bound through PropertyInfo, so a wrong type or range shows up only
        ' at run time.
        op_VolumeProperty.SetValue(i_SpeechSynthesizerInstance, m_lVolume, System.Reflection.BindingFlags.CreateInstance, Nothing, Nothing, Nothing)

        s_PropertyName = "Rate"
        Dim op_RateProperty As Reflection.PropertyInfo = ot_SpeechSynthesizerKlass.GetProperty(s_PropertyName)
        If (op_RateProperty Is Nothing) Then
            SetError(SpeechRes.errUnableToGetPropertyX, s_PropertyName)
            Return False
        End If
        op_RateProperty.SetValue(i_SpeechSynthesizerInstance, m_lRate, System.Reflection.BindingFlags.CreateInstance, Nothing, Nothing, Nothing)

        Dim s_MethodName As String = "SpeakAsync"
        Dim om_SpeakMethod As Reflection.MethodInfo
        Try
            ' Asking for a single String parameter selects the text overload of SpeakAsync among
            ' its overloads.
            om_SpeakMethod = ot_SpeechSynthesizerKlass.GetMethod(s_MethodName, New Type() {GetType(String)})
        Catch ex As Exception
            SetError(ex, SpeechRes.errUnableToGetMethodX, s_MethodName)
            Return False
        End Try

        If om_SpeakMethod Is Nothing Then
            SetError(SpeechRes.errUnableToGetMethodX, s_MethodName)
            Return False
        End If

        Try
            ' SpeakAsync returns at once; an exception raised inside the invoked method arrives
            ' wrapped and is caught here.
            om_SpeakMethod.Invoke(i_SpeechSynthesizerInstance, New String() {Text})
        Catch ex As Exception
            SetError(ex, SpeechRes.errAnErrorOccurredWhileSendingTextXToSpeechSynthesizer, Text)
            Return False
        End Try


        Return True

    End Function
End Class
