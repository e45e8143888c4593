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
    Private m_sURLMask As String
    Private m_sRegExp As String
    Private m_sCountryCode As String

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

    Public Function TryGetNameForPhoneNumber(PhoneNumber As String, ByRef Result As String) As Boolean
        ClearError()
        Dim lry As Boolean = False
        Result = String.Empty

        If (m_oBrowser Is Nothing) Then m_oBrowser = New HTTPBrowser(m_sURLMask, New String() {String.Empty}, m_sRegExp, RegexOptions.IgnoreCase Or RegexOptions.ExplicitCapture Or RegexOptions.Compiled Or RegexOptions.Singleline)

        m_oBrowser.UrlArgs = New String() {PhoneNumber}
        m_oBrowser.Browse()
        If m_oBrowser.HasAnError Then
            SetError(RufIdentRes.errErrorWhileCallingUrlFromProviderX, m_sName)
        Else
            If (Not String.IsNullOrEmpty(m_oBrowser.HTMLCode)) Then
                m_oBrowser.Search()
                If m_oBrowser.HasAnError Then
                    SetError(RufIdentRes.errErrorWhileValidatingResponseFromProviderX, m_sName)
                    Exit Function
                End If
                If m_oBrowser.MatchCount > 0 Then Result = CreateResultFromMatches()
            End If
            lry = True
        End If

        Return lry
    End Function

    Private Function CreateResultFromMatches() As String
        Dim i, u As Integer
        Dim lryName, lryAddress As String
        lryName = String.Empty
        lryAddress = String.Empty
        Dim lry As String = String.Empty

        If (m_oBrowser Is Nothing) Then Return lry

        For i = 0 To m_oBrowser.MatchCount - 1
            If (m_oBrowser(i) > 0) Then
                For u = 0 To m_oBrowser(i) - 1
                    lryName = m_oBrowser.Match(i, "Name", u).Trim
                    lryAddress = String.Empty
                    If m_sRegExp.IndexOf("(?<Address>") >= 0 Then
                        lryAddress = m_oBrowser.Match(i, "Address", u).Trim
                    Else
                        If m_sRegExp.IndexOf("(?<Street>") >= 0 Then lryAddress = lryAddress & m_oBrowser.Match(i, "Street", u).Trim & ", "
                        If m_sRegExp.IndexOf("(?<PostalCode>") >= 0 Then lryAddress = lryAddress & m_oBrowser.Match(i, "PostalCode", u).Trim & " "
                        If m_sRegExp.IndexOf("(?<Location>") >= 0 Then lryAddress = lryAddress & m_oBrowser.Match(i, "Location", u).Trim
                    End If
                    If lryName.Length > 0 Then
                        lryName = m_oBrowser.GetTextOnly(lryName)
                        lryName = m_oBrowser.RemoveWhiteSpaceAndEnter(lryName)
                        lryName = m_oBrowser.RemoveMultiSpaces(lryName)

                        lryName = lryName.Replace(" ,", ",")
                        lryName = lryName.Replace(",,", ",")
                        If lryName.Length > 0 AndAlso lryName.Substring(lryName.Length - 1) = "," Then lryName = lryName.Substring(0, lryName.Length - 1)

                        If lryName.IndexOf("1. ") = 0 Then lryName = lryName.Substring(3)
                    End If
                    If lryAddress.Length > 0 Then
                        lryAddress = lryAddress.Replace("<br />", ", ")
                        lryAddress = lryAddress.Replace("<br/>", ", ")
                        lryAddress = lryAddress.Replace("<br>", ", ")
                        lryAddress = lryAddress.Replace("</div>", ", ")
                        lryAddress = lryAddress.Replace("</p>", ", ")

                        lryAddress = m_oBrowser.GetTextOnly(lryAddress)
                        lryAddress = m_oBrowser.RemoveWhiteSpaceAndEnter(lryAddress)
                        lryAddress = m_oBrowser.RemoveMultiSpaces(lryAddress)

                        lryAddress = lryAddress.Replace(" ,", ",")
                        lryAddress = lryAddress.Replace(",,", ",")
                        If lryAddress.Length > 0 AndAlso lryAddress.Substring(lryAddress.Length - 1) = "," Then lryAddress = lryAddress.Substring(0, lryAddress.Length - 1)
                    End If

                    If lryName.Length = 0 And lryAddress.Length = 0 Then Continue For
                    If lry.Length > 0 Then lry = lry & "; "

                    If lryName.Length = 0 Then
                        lry = lry & lryAddress.Trim
                    ElseIf lryAddress.Length = 0 Then
                        lry = lry & lryName.Trim
                    Else
                        lry = lry & String.Format("{0}, {1}", lryName.Trim, lryAddress.Trim).Replace(" ,", ",").Replace(",,", ",").Trim
                    End If
                Next
            End If
        Next

        Return lry
    End Function
End Class
#End Region
