''' <summary>
''' Reverse lookup: asks the providers of a number's country for the name behind it. The providers
''' are listed in RufIdentProviders.txt beside the program, one a line:
''' Name;CountryCode;URLMask;RegExp;TestNumber (URLMask takes the number as {0}).
''' </summary>
Public Class RufIdentManager
    Inherits BaseErrorMessage

    Private ReadOnly m_Providers As New List(Of RufIdentProvider)
    Private ReadOnly m_TestNumbers As New Dictionary(Of RufIdentProvider, String)

    Public Event StatusChanged(ByVal Status As String, ByVal Append As Boolean)

    Public Sub New()
        MyBase.New()
        ClearError()
        Dim sFile As String = System.IO.Path.Combine(Application.StartupPath, "RufIdentProviders.txt")
        If Not System.IO.File.Exists(sFile) Then Exit Sub
        For Each sLine As String In System.IO.File.ReadAllLines(sFile)
            Dim sParts() As String = sLine.Split(";"c)
            If sLine.Trim.Length = 0 OrElse sLine.StartsWith("#") OrElse sParts.Length < 4 Then Continue For
            Dim oProvider As New RufIdentProvider(sParts(0), sParts(1), g_dZeroDate, sParts(2), sParts(3))
            m_Providers.Add(oProvider)
            If sParts.Length > 4 Then m_TestNumbers.Add(oProvider, sParts(4))
        Next
    End Sub

    Public ReadOnly Property Providers As List(Of RufIdentProvider)
        Get
            Return m_Providers
        End Get
    End Property

    ''' <summary>Each provider must find a name for its test number; a provider that does is validated today.</summary>
    Public Function TryTestProviders() As Boolean
        Dim sResult As String = String.Empty
        ClearError()
        For Each oProvider As RufIdentProvider In m_Providers
            Dim sNumber As String = String.Empty
            If Not m_TestNumbers.TryGetValue(oProvider, sNumber) Then Continue For
            RaiseEvent StatusChanged(String.Format(RufIdentRes.txtSearchingXWithCountryCodeY, sNumber, oProvider.CountryCode), False)
            If oProvider.TryGetNameForPhoneNumber(sNumber, sResult) AndAlso sResult.Length > 0 Then
                oProvider.DateOfValidation = Today
            Else
                SetError(oProvider, RufIdentRes.errErrorWhileSearchingNumberXWithProviderY, sNumber, oProvider.Name)
            End If
        Next
        RaiseEvent StatusChanged(String.Empty, False)
        Return Not HasAnError
    End Function

    ''' <summary>
    ''' Asks the providers of the country for the number; when none knows it, for the number's
    ''' switchboard (its last digits replaced by 0, up to three). True when a name was found.
    ''' </summary>
    Public Function TryGetNameForSimilarPhoneNumbers(ByVal PhoneNumber As String, ByVal CountryCode As String, ByRef Result As String) As Boolean
        Result = String.Empty
        ClearError()
        If String.IsNullOrEmpty(PhoneNumber) Then Return False
        For iCut As Integer = 0 To Math.Min(3, PhoneNumber.Length - 1)
            Dim sNumber As String = If(iCut = 0, PhoneNumber, PhoneNumber.Substring(0, PhoneNumber.Length - iCut) & "0")
            RaiseEvent StatusChanged(String.Format(RufIdentRes.txtSearchingXWithCountryCodeY, sNumber, CountryCode), False)
            For Each oProvider As RufIdentProvider In m_Providers
                If oProvider.CountryCode <> CountryCode Then Continue For
                If Not oProvider.TryGetNameForPhoneNumber(sNumber, Result) Then
                    SetError(oProvider, RufIdentRes.errErrorWhileSearchingNumberXWithProviderY, sNumber, oProvider.Name)
                ElseIf Result.Length > 0 Then
                    Return True
                End If
            Next
        Next
        Return False
    End Function

End Class

Partial Public Class RufIdentProvider

    Public Sub New()
        MyBase.New()
        ClearError()
    End Sub

End Class
