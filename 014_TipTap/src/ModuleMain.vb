''' <summary>
''' Start of TipTap and the globals the program shares: the configuration, the telephony manager,
''' the call history, the search cache, the splash screen and the registration.
''' </summary>
Public Module ModuleMain

    Public g_Configuration As TipTap.Configuration.TipTapConfiguration
    Public g_Tapi As TapiManager
    Public g_CallHistory As CallHistoryManager
    Public g_CallSearch As CallSearchManager
    Public g_frmSplashScreen As FormSplashScreen
    Public g_Registration As MSReg4Lib.clMSReg4Lib
    ''' <summary>The empty date: a date equal to it is stored as NULL.</summary>
    Public g_dZeroDate As Date = Nothing

    ''' <summary>
    ''' Arguments: [command [value1 [value2]]]. A second start hands its arguments to the first
    ''' instance and ends.
    ''' </summary>
    Public Sub Main(ByVal Args() As String)
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)

        If SingletonController.IamFirst(AddressOf ReceiveArguments) = False Then
            SingletonController.Send(Args)
            Exit Sub
        End If

        Try
            g_frmSplashScreen = New FormSplashScreen
            g_frmSplashScreen.Show()
            g_frmSplashScreen.PrintStatus(GlobalRes.txtStartingProgram)

            g_Registration = New MSReg4Lib.clMSReg4Lib
            g_Registration.RegistrierungLaden()

            Dim oApplication As New TipTapApplication()
            oApplication.Run(Args)
        Finally
            If g_frmSplashScreen IsNot Nothing Then
                g_frmSplashScreen.Close()
                g_frmSplashScreen = Nothing
            End If
            If g_Tapi IsNot Nothing Then g_Tapi.Deactivate()
            SingletonController.Cleanup()
        End Try
    End Sub

    ''' <summary>The arguments of a second start: its command runs in the main window, else the window comes to the front.</summary>
    Private Sub ReceiveArguments(ByVal Args() As String)
        If Args Is Nothing OrElse Args.Length = 0 Then
            SingletonController.ShowFirstInstance()
        Else
            SingletonController.MainFormDoCommand(Args(0), If(Args.Length > 1, Args(1), String.Empty), If(Args.Length > 2, Args(2), String.Empty), False)
        End If
    End Sub

    ''' <summary>The shown text of a column's display name (GlobalRes); other texts come back as given.</summary>
    Public Function Translate(ByVal Text As String) As String
        Select Case Text
            Case "Nummer" : Return GlobalRes.dnNumber
            Case "Datum" : Return GlobalRes.dnDate
            Case "Dauer" : Return GlobalRes.dnDuration
            Case "Richtung" : Return GlobalRes.dnDirection
            Case "Status" : Return GlobalRes.dnStatus
            Case "Name" : Return GlobalRes.dnName
            Case "Adresse" : Return GlobalRes.dnAddress
            Case "Land" : Return GlobalRes.dnCountry
            Case "Region" : Return GlobalRes.dnRegion
            Case "Notiz" : Return GlobalRes.dnNote
            Case "Quelle" : Return GlobalRes.dnSource
            Case "Feld" : Return GlobalRes.dnField
            Case "Extra" : Return GlobalRes.dnExtra
            Case "Protokolliert" : Return GlobalRes.dnIsProtocolled
        End Select
        Return Text
    End Function

End Module
