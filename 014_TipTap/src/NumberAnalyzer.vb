''' <summary>
''' Splits a dialled number into country code, area code and local part, and looks up the country
''' and area names, using the g_Tapi object for the current location and code lookups. Each call to
''' Analyze or AnalyzeFast first clears every field, then cleans the input with Filter, so the
''' properties only reflect the most recent call. Analyze looks up the area code and the names,
''' while AnalyzeFast only splits off the country code and a leading zero and leaves Country and
''' Area empty.
''' </summary>
Public Class NumberAnalyzer

    Private m_RawNumber As String = ""
    Private m_FilteredNumber As String = ""
    Private m_CountryCode As String = ""
    Private m_AreaCode As String = ""
    Private m_LocalCode As String = ""
    Private m_Country As String = ""
    Private m_Area As String = ""

    Public ReadOnly Property RawNumber() As String
        Get
            RawNumber = m_RawNumber
        End Get
    End Property

    Public ReadOnly Property CountryCode() As String
        Get
            CountryCode = m_CountryCode
        End Get
    End Property

    Public ReadOnly Property Country() As String
        Get
            Return m_Country
        End Get
    End Property

    Public ReadOnly Property AreaCode() As String
        Get
            AreaCode = m_AreaCode
        End Get
    End Property

    Public ReadOnly Property Area() As String
        Get
            Return m_Area
        End Get
    End Property

    Public ReadOnly Property LocalCode() As String
        Get
            LocalCode = m_LocalCode
        End Get
    End Property

    Public ReadOnly Property FilterdNumber() As String
        Get
            FilterdNumber = m_FilteredNumber
        End Get
    End Property

    Public Sub Analyze(ByVal RawNumber As String)

        ' Every result is reset first, so a branch that sets only some fields never leaves values
        ' from an earlier number behind.
        m_RawNumber = ""
        m_FilteredNumber = ""
        m_CountryCode = ""
        m_AreaCode = ""
        m_LocalCode = ""
        m_Country = ""
        m_Area = ""

        m_RawNumber = RawNumber
        m_FilteredNumber = Filter(m_RawNumber)
        Dim fNr As String = m_FilteredNumber

        ' Numbers of up to three digits are taken as local numbers in the current country and
        ' area; the Return also skips the name lookup at the end, so Country and Area stay empty
        ' for them.
        Select Case fNr.Length
            Case Is <= 3
                m_CountryCode = g_Tapi.CurrentCountryCode
                m_AreaCode = g_Tapi.CurrentAreaCode
                m_LocalCode = fNr
                Return
            Case Else
                ' A leading "00", which Filter also produces from a leading "+", marks an
                ' international number. Example: "+49 30 1234567" filters to "0049301234567" and
                ' becomes "49301234567"; if g_Tapi returns "49", the rest is "301234567".
                If fNr.Substring(0, 2) = "00" Then
                    fNr = fNr.Substring(2)
                    m_CountryCode = g_Tapi.GetCountryCodeFromNumber(fNr)
                    ' If no country code is recognised, or nothing follows it, the whole filtered
                    ' number is kept as the local part with no country or area.
                    If m_CountryCode.Length = 0 Then
                        m_CountryCode = ""
                        m_AreaCode = ""
                        m_LocalCode = m_FilteredNumber
                    Else
                        fNr = fNr.Substring(m_CountryCode.Length)
                        If fNr.Length = 0 Then
                            m_CountryCode = ""
                            m_AreaCode = ""
                            m_LocalCode = m_FilteredNumber
                        Else
                            ' The area code lookup is given the number with a leading zero; in the
                            ' example "301234567" becomes "0301234567", and if the lookup returns
                            ' "030" the local part is "1234567".
                            If fNr.Substring(0, 1) <> "0" Then
                                fNr = "0" & fNr
                            End If
                            m_AreaCode = g_Tapi.GetAreaCodeFromNumber(m_CountryCode, fNr)
                            If m_AreaCode.Length = 0 Then
                                m_LocalCode = fNr
                            Else
                                m_LocalCode = fNr.Substring(m_AreaCode.Length)
                            End If
                        End If
                    End If
                ElseIf fNr.Substring(0, 1) = "0" Then
                    m_CountryCode = g_Tapi.CurrentCountryCode
                    m_AreaCode = g_Tapi.GetAreaCodeFromNumber(m_CountryCode, fNr)
                    If m_AreaCode.Length = 0 Then
                        m_LocalCode = fNr
                    Else
                        m_LocalCode = fNr.Substring(m_AreaCode.Length)
                    End If
                Else
                    m_CountryCode = g_Tapi.CurrentCountryCode
                    m_AreaCode = g_Tapi.CurrentAreaCode
                    m_LocalCode = fNr
                End If
        End Select

        ' Names are looked up only for codes that were found; the area name also needs a country
        ' code.
        If m_CountryCode.Length > 0 Then
            m_Country = g_Tapi.GetCountryFromCode(m_CountryCode)
            If m_AreaCode.Length > 0 Then m_Area = g_Tapi.GetAreaFromCode(m_CountryCode, m_AreaCode)
        End If

    End Sub

    ''' <summary>
    ''' Splits the number without any area code lookup. OptCountryCode, when not empty, replaces the
    ''' current country, and AddZeroWhileMissing treats a number without a leading zero as a
    ''' national number.
    ''' </summary>
    Public Sub AnalyzeFast(ByVal RawNumber As String, ByVal OptCountryCode As String, ByVal AddZeroWhileMissing As Boolean)

        m_RawNumber = ""
        m_FilteredNumber = ""
        m_CountryCode = ""
        m_AreaCode = ""
        m_LocalCode = ""
        m_Country = ""
        m_Area = ""

        m_RawNumber = RawNumber
        m_FilteredNumber = Filter(m_RawNumber)
        Dim fNr As String = m_FilteredNumber

        Select Case fNr.Length
            Case Is <= 3
                If OptCountryCode.Length > 0 Then
                    m_CountryCode = OptCountryCode
                Else
                    m_CountryCode = g_Tapi.CurrentCountryCode
                End If

                m_LocalCode = fNr
                Return
            Case Else
                ' The length is at least four here, so the two-character checks below cannot run
                ' past the end. With the flag, "301234" becomes "0301234" and takes the national
                ' branch, giving local part "301234".
                If AddZeroWhileMissing Then
                    If fNr.Substring(0, 1) <> "0" Then
                        fNr = "0" & fNr
                    End If
                End If

                If fNr.Substring(0, 2) = "00" Then
                    fNr = fNr.Substring(2)
                    m_CountryCode = g_Tapi.GetCountryCodeFromNumber(fNr)

                    ' An unrecognised country code falls back to the current country, and the
                    ' local part keeps the full filtered number, including its "00".
                    If m_CountryCode.Length = 0 Then
                        m_CountryCode = g_Tapi.CurrentCountryCode
                        m_LocalCode = m_FilteredNumber
                    Else
                        fNr = fNr.Substring(m_CountryCode.Length)

                        If fNr.Length = 0 Then
                            m_LocalCode = m_FilteredNumber
                        ElseIf fNr.Substring(0, 1) = "0" Then
                            m_LocalCode = fNr.Substring(1)
                        Else
                            m_LocalCode = fNr
                        End If
                    End If
                ElseIf fNr.Substring(0, 1) = "0" Then
                    If OptCountryCode.Length > 0 Then
                        m_CountryCode = OptCountryCode
                    Else
                        m_CountryCode = g_Tapi.CurrentCountryCode
                    End If

                    ' Only the leading zero is removed; the area code stays in the local part.
                    m_LocalCode = fNr.Substring(1)
                Else
                    If OptCountryCode.Length > 0 Then
                        ' The current area code is only assumed when the given country is the
                        ' current one.
                        If g_Tapi.CurrentCountryCode = OptCountryCode Then
                            m_AreaCode = g_Tapi.CurrentAreaCode
                        Else
                            m_AreaCode = ""
                        End If

                        m_CountryCode = OptCountryCode
                    Else
                        m_CountryCode = g_Tapi.CurrentCountryCode
                        m_AreaCode = g_Tapi.CurrentAreaCode
                    End If

                    m_LocalCode = fNr
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Trims the input, drops a leading "T" when more characters follow it, and keeps only digits
    ''' and "*". A "+" becomes "00" only when no digit or "*" has been kept yet; any other "+" is
    ''' dropped.
    ''' </summary>
    Private Function Filter(ByVal Number As String) As String

        Dim FNumber As String = Number.Trim
        If FNumber.Length > 1 Then
            If FNumber(0) = "T" Then FNumber = FNumber.Substring(1)
        End If
        FNumber = FNumber.ToLower()

        Dim iLen As Integer = FNumber.Length()
        Dim I As Integer
        Dim sChar As Integer
        Dim rString As String = ""
        Dim Plussed As Boolean = False

        For I = 0 To iLen - 1
            sChar = AscW(FNumber(I))
            Select Case sChar
                Case 48 To 57 ' 0-9
                    rString = rString & Chr(sChar)
                Case 43 ' +
                    ' Plussed stops a second leading "+" from adding a second "00", so "++49"
                    ' gives "0049".
                    If Not Plussed Then
                        If rString.Length = 0 Then
                            rString = "00"
                            Plussed = True
                        End If
                    End If
                Case 42 ' *
                    rString = rString & Chr(sChar)
                Case Else
            End Select
        Next I

        Filter = rString

    End Function

End Class
