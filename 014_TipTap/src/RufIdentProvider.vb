Option Strict On
Option Explicit On

Imports Microsoft.VisualBasic
Imports System
Imports System.Text.RegularExpressions
Imports System.Windows.Forms

#Region "Provider-Klasse"
Partial Public Class RufIdentProvider
    Inherits BaseErrorMessage

    Private m_sName As String
    Private m_oDateOfValidation As Date
    ''' <summary>
    ''' URL pattern handed to HTTPBrowser, with the phone number as its only argument on each
    ''' lookup.
    ''' </summary>
    Private m_sURLMask As String
    ''' <summary>
    ''' The pattern must capture a group named Name and may capture Address, or Street, PostalCode
    ''' and Location, because CreateResultFromMatches reads only those group names.
    ''' </summary>
    Private m_sRegExp As String
    Private m_sCountryCode As String

    ''' <summary>
    ''' Created on the first lookup from the mask and pattern current at that moment, then reused;
    ''' later changes to URLMask or RegExp do not reach an existing browser.
    ''' </summary>
    Private m_oBrowser As HTTPBrowser

    Public Sub New(Name As String, CountryCode As String, DateOfValidation As Date, URLMask As String, RegExp As String)
        Me.New()
        m_sName = Name
        m_sCountryCode = CountryCode
        m_oDateOfValidation = DateOfValidation
        m_sURLMask = URLMask
        m_sRegExp = RegExp
    End Sub

    Public Property URLMask As String
        Get
            URLMask = Me.m_sURLMask
        End Get
        Set(Value As String)
            m_sURLMask = Value
        End Set
    End Property

    Public Property RegExp As String
        Get
            RegExp = Me.m_sRegExp
        End Get
        Set(Value As String)
            m_sRegExp = Value
        End Set
    End Property

    Public Property CountryCode As String
        Get
            CountryCode = Me.m_sCountryCode
        End Get
        Set(Value As String)
            m_sCountryCode = Value
        End Set
    End Property

    Public Property Name As String
        Get
            Name = Me.m_sName
        End Get
        Set(Value As String)
            m_sName = Value
        End Set
    End Property

    Public Property DateOfValidation As Date
        Get
            DateOfValidation = Me.m_oDateOfValidation
        End Get
        Set(Value As Date)
            m_oDateOfValidation = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns True whenever the page was fetched and validated, even if nothing matched, in which
    ''' case Result stays empty; it returns False after a fetch or search error, with the error text
    ''' set through SetError.
    ''' </summary>
    Public Function TryGetNameForPhoneNumber(PhoneNumber As String, ByRef Result As String) As Boolean
        ClearError()
        Dim bResult As Boolean = False
        Result = String.Empty

        ' ExplicitCapture keeps only named groups, which is all the result builder reads, and
        ' Singleline lets the dot span the line breaks of the HTML page.
        If (m_oBrowser Is Nothing) Then m_oBrowser = New HTTPBrowser(m_sURLMask, New String() {String.Empty}, m_sRegExp, RegexOptions.IgnoreCase Or RegexOptions.ExplicitCapture Or RegexOptions.Compiled Or RegexOptions.Singleline)

        ' Arguments are replaced on every call, so one browser serves all lookups of this
        ' provider.
        m_oBrowser.UrlArgs = New String() {PhoneNumber}
        m_oBrowser.Browse()
        If m_oBrowser.HasAnError Then
            SetError(RufIdentRes.errErrorWhileCallingUrlFromProviderX, m_sName)
        Else
            ' An empty response still counts as success and yields an empty Result.
            If (Not String.IsNullOrEmpty(m_oBrowser.HTMLCode)) Then
                m_oBrowser.Search()
                If m_oBrowser.HasAnError Then
                    SetError(RufIdentRes.errErrorWhileValidatingResponseFromProviderX, m_sName)
                    ' Exit Function returns the implicit return value, which is still False here.
                    Exit Function
                End If
                If m_oBrowser.MatchCount > 0 Then Result = CreateResultFromMatches()
            End If
            bResult = True
        End If

        Return bResult
    End Function

    ''' <summary>
    ''' Joins one entry per captured hit, each as "Name, Address", separated by "; ".
    ''' </summary>
    Private Function CreateResultFromMatches() As String
        Dim i, u As Integer
        Dim sName, sAddress As String
        sName = String.Empty
        sAddress = String.Empty
        Dim sResult As String = String.Empty

        If (m_oBrowser Is Nothing) Then Return sResult

        For i = 0 To m_oBrowser.MatchCount - 1
            ' The browser's indexer gives how many entries match i holds, and u walks through
            ' them.
            If (m_oBrowser(i) > 0) Then
                For u = 0 To m_oBrowser(i) - 1
                    sName = m_oBrowser.Match(i, "Name", u).Trim
                    sAddress = String.Empty
                    ' A single Address group wins; otherwise the address is built as "Street,
                    ' PostalCode Location", for example "Main St 5, 12345 Town". Checking the
                    ' pattern text first means absent groups are never queried.
                    If m_sRegExp.IndexOf("(?<Address>") >= 0 Then
                        sAddress = m_oBrowser.Match(i, "Address", u).Trim
                    Else
                        If m_sRegExp.IndexOf("(?<Street>") >= 0 Then sAddress = sAddress & m_oBrowser.Match(i, "Street", u).Trim & ", "
                        If m_sRegExp.IndexOf("(?<PostalCode>") >= 0 Then sAddress = sAddress & m_oBrowser.Match(i, "PostalCode", u).Trim & " "
                        If m_sRegExp.IndexOf("(?<Location>") >= 0 Then sAddress = sAddress & m_oBrowser.Match(i, "Location", u).Trim
                    End If
                    If sName.Length > 0 Then
                        sName = m_oBrowser.GetTextOnly(sName)
                        sName = m_oBrowser.RemoveWhiteSpaceAndEnter(sName)
                        sName = m_oBrowser.RemoveMultiSpaces(sName)

                        sName = sName.Replace(" ,", ",")
                        sName = sName.Replace(",,", ",")
                        ' Only one trailing comma is removed here.
                        If sName.Length > 0 AndAlso sName.Substring(sName.Length - 1) = "," Then sName = sName.Substring(0, sName.Length - 1)

                        ' Strips a leading list number such as "1. Doe" to "Doe".
                        If sName.IndexOf("1. ") = 0 Then sName = sName.Substring(3)
                    End If
                    If sAddress.Length > 0 Then
                        ' Line breaks and closing block tags become comma separators before the
                        ' tags are stripped, so separate address lines do not run together.
                        sAddress = sAddress.Replace("<br />", ", ")
                        sAddress = sAddress.Replace("<br/>", ", ")
                        sAddress = sAddress.Replace("<br>", ", ")
                        sAddress = sAddress.Replace("</div>", ", ")
                        sAddress = sAddress.Replace("</p>", ", ")

                        sAddress = m_oBrowser.GetTextOnly(sAddress)
                        sAddress = m_oBrowser.RemoveWhiteSpaceAndEnter(sAddress)
                        sAddress = m_oBrowser.RemoveMultiSpaces(sAddress)

                        sAddress = sAddress.Replace(" ,", ",")
                        sAddress = sAddress.Replace(",,", ",")
                        If sAddress.Length > 0 AndAlso sAddress.Substring(sAddress.Length - 1) = "," Then sAddress = sAddress.Substring(0, sAddress.Length - 1)
                    End If

                    ' A hit with neither name nor address adds nothing, not even a separator.
                    If sName.Length = 0 And sAddress.Length = 0 Then Continue For
                    If sResult.Length > 0 Then sResult = sResult & "; "

                    If sName.Length = 0 Then
                        sResult = sResult & sAddress.Trim
                    ElseIf sAddress.Length = 0 Then
                        sResult = sResult & sName.Trim
                    Else
                        ' Name "Doe" and address "Main St 5, 12345 Town" give "Doe, Main St 5,
                        ' 12345 Town"; the replacements tidy commas that meet at the join.
                        sResult = sResult & String.Format("{0}, {1}", sName.Trim, sAddress.Trim).Replace(" ,", ",").Replace(",,", ",").Trim
                    End If
                Next
            End If
        Next

        Return sResult
    End Function
End Class
#End Region
