' Stand-in for System.Speech's SpeechSynthesizer (Mono has no System.Speech): the text goes to
' Debian's espeak-ng, loud as Volume (0-100) and fast as Rate (-10 to 10). With the environment
' variable SPEECH_STANDIN_WAV set, espeak-ng writes the speech to that wave file instead of playing it.
Namespace Global.System.Speech.Synthesis

    Public Class SpeechSynthesizer
        Implements IDisposable

        Public Property Volume As Integer = 100
        Public Property Rate As Integer = 0

        ''' <summary>Starts speaking and returns at once.</summary>
        Public Sub SpeakAsync(ByVal textToSpeak As String)
            Dim sArgs As String = String.Format("-a {0} -s {1}", Math.Max(0, Math.Min(100, Volume)) * 2, 175 + Math.Max(-10, Math.Min(10, Rate)) * 25)
            Dim sWave As String = Environment.GetEnvironmentVariable("SPEECH_STANDIN_WAV")
            If Not String.IsNullOrEmpty(sWave) Then sArgs &= " -w """ & sWave & """"
            Dim oStart As New Diagnostics.ProcessStartInfo("espeak-ng", sArgs & " -- """ & textToSpeak.Replace("""", "'") & """")
            oStart.UseShellExecute = False
            Diagnostics.Process.Start(oStart).Dispose()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

End Namespace
