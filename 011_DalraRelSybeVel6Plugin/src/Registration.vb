''' <summary>
''' Wraps a registration library object for the plugin. It feeds that object three parallel tables
''' of product names, license keys and supported base-product versions, and exposes its state
''' through properties. Each library-backed property falls back to a fixed value when no library
''' object exists. The checkRegistrierung functions run the registration check: they load or reuse
''' the registration, open the registration dialog when the mode is blocked or test version, and
''' return the resulting mode. BaseProductVersion, set by the caller before checking, drives a
''' prefix-based version test against the table row chosen by the license short code.
''' </summary>
Public Class Registration : Inherits ErrorHandling.BaseErrorMessage
    Private m_Registration As MSReg4Lib.clMSReg4Lib
    Private m_oAnwendung As System.Reflection.AssemblyTrademarkAttribute
    Private m_sAnwendung As String
    Private m_aProduktNamen() As String
    Private m_aProduktLizenzen() As String
    Private m_aProduktVersionen() As String
    Private m_sBaseProductVersion As String
    Private m_sBaseProductName As String
    Public Sub New()
        MyBase.new()
        m_Registration = New MSReg4Lib.clMSReg4Lib() ' just to show compiler warnings that m_Reg... is not initialized instantly

        ' Anwendungskennung aus dem Assembly lesen, als Kennzeichnung in der Reg-Datei 
        m_oAnwendung = CType(System.Attribute.GetCustomAttribute(System.Reflection.Assembly.GetExecutingAssembly(), GetType(System.Reflection.AssemblyTrademarkAttribute)), System.Reflection.AssemblyTrademarkAttribute)
        ' The executing assembly must carry an AssemblyTrademarkAttribute; otherwise
        ' GetCustomAttribute returns Nothing and reading Trademark here throws, so construction
        ' fails.
        m_sAnwendung = m_oAnwendung.Trademark()

        ' Product names, kept in step with m_aProduktLizenzen and m_aProduktVersionen: all three
        ' hold 25 entries, and a license key found at index i selects name i and version row i.
        m_aProduktNamen = New String() {ResSybeVel.ProductNameSybeVel, _
            ResSybeVel.ProductNameACTEnterprise & " " & 16, ResSybeVel.ProductNameACTEnterpriseComponents & " " & 16, _
            ResSybeVel.ProductNameACTEnterprise & " " & 17, ResSybeVel.ProductNameACTEnterpriseComponents & " " & 17, _
            ResSybeVel.ProductNameACTEnterprise & " " & 18, ResSybeVel.ProductNameACTEnterpriseComponents & " " & 18, _
            ResSybeVel.ProductNameACTEnterprise & " " & 19, ResSybeVel.ProductNameACTEnterpriseComponents & " " & 19, _
            ResSybeVel.ProductNameSybeVelPlus & " " & 20, ResSybeVel.ProductNameSybeVelPlusComponents & " " & 20, _
            ResSybeVel.ProductNameSybeVelPlus & " " & 21, ResSybeVel.ProductNameSybeVelPlusComponents & " " & 21, _
            ResSybeVel.ProductNameSybeVelPlus & " " & 22, ResSybeVel.ProductNameSybeVelPlusComponents & " " & 22, _
            ResSybeVel.ProductNameSybeVelPlus & " " & 23, ResSybeVel.ProductNameSybeVelPlusComponents & " " & 23, _
            ResSybeVel.ProductNameSybeVelPlus & " " & 24, ResSybeVel.ProductNameSybeVelPlusComponents & " " & 24, _
            ResSybeVel.ProductNameSybeVelPlus & " " & 25, ResSybeVel.ProductNameSybeVelPlusComponents & " " & 25, _
            ResSybeVel.ProductNameSybeVelPlus & " " & 26, ResSybeVel.ProductNameSybeVelPlusComponents & " " & 26, _
            ResSybeVel.ProductNameSybeVel, ResSybeVel.ProductNameMSAddonRentPackage}

        ' Each entry is two decimal numbers joined as text, the same shape GetIndexOfLicense
        ' builds from the license short code, so matching is a plain string comparison.
        m_aProduktLizenzen = New String() {(CStr(119) & CStr(97)).ToString(), _
            (CStr(100) & CStr(107)).ToString(), (CStr(122) & CStr(101)).ToString(), (CStr(99) & CStr(114)).ToString(), _
            (CStr(104) & CStr(119)).ToString(), (CStr(110) & CStr(116)).ToString(), (CStr(107) & CStr(97)).ToString(), _
            (CStr(103) & CStr(116)).ToString(), (CStr(119) & CStr(120)).ToString(), (CStr(116) & CStr(98)).ToString(), _
            (CStr(102) & CStr(115)).ToString(), (CStr(109) & CStr(97)).ToString(), (CStr(121) & CStr(115)).ToString(), _
            (CStr(102) & CStr(105)).ToString(), (CStr(109) & CStr(116)).ToString(), (CStr(120) & CStr(97)).ToString(), _
            (CStr(98) & CStr(109)).ToString(), (CStr(100) & CStr(109)).ToString(), (CStr(110) & CStr(115)).ToString(), _
            (CStr(120) & CStr(110)).ToString(), (CStr(114) & CStr(117)).ToString(), (CStr(117) & CStr(115)).ToString(), _
            (CStr(105) & CStr(122)).ToString(), (CStr(119) & CStr(97)).ToString(), (CStr(114) & CStr(115)).ToString()}

        ' Supported base-product version prefixes per license; an empty entry means no
        ' restriction, because IsVersionCompatible then finds no items and returns True.
        m_aProduktVersionen = New String() {"", "16", "16", "17", "17", "18", "18", "19", "19", _
            "20", "20", "21", "21", "22", "22", "23", "23", "24", "24", "25", "25", "26", "26", "", ""}

        ' While these stay empty, IsVersionCompatible returns True, so no version check happens
        ' until the caller sets BaseProductVersion.
        m_sBaseProductName = String.Empty
        m_sBaseProductVersion = String.Empty
    End Sub 'New

    ''' <summary>
    ''' Replaces the library object with a fresh one, hands it the tables, the application name and
    ''' the demo text, and loads the stored registration.
    ''' </summary>
    Public Sub init(ByVal sDemoMsg As String)
        ' Clears any earlier error so a successful call leaves no stale error state.
        ClearError()
        Try
            m_Registration = New MSReg4Lib.clMSReg4Lib()
            With m_Registration
                .ProduktNamen = m_aProduktNamen
                .ProduktLizenzen = m_aProduktLizenzen
                ' The first two trademark characters are read as digits giving start and length of
                ' the name inside the trademark; e.g. "24ABCDEF" gives Substring(2, 4) = "ABCD".
                .Name = m_sAnwendung.Substring(Val(m_sAnwendung.Chars(0)), Val(m_sAnwendung.Chars(1)))
                .HinweisTestVersion = sDemoMsg
                .RegistrierungLaden()
            End With
        Catch ex As Exception
            SetError(ex, ResSybeVel.errUnableToInitRegistration)
            ' Dropping the object is what turns initialized False and switches every
            ' library-backed property to its fallback.
            m_Registration = Nothing
        End Try
    End Sub
    Public Property BaseProductVersion() As String
        Get
            Return m_sBaseProductVersion
        End Get
        Set(ByVal value As String)
            m_sBaseProductVersion = value
        End Set
    End Property

    Public Property BaseProductName() As String
        Set(ByVal value As String)
            m_sBaseProductName = value
        End Set
        Get
            Return m_sBaseProductName
        End Get
    End Property

    ''' <summary>
    ''' The constructor already creates a library object, so this is True even before init and only
    ''' becomes False after init fails.
    ''' </summary>
    Public ReadOnly Property initialized() As Boolean
        Get
            If m_Registration Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

    Public ReadOnly Property RegistrierungsModus() As RegistrationMode
        Get
            ' Without a library object the mode reads as Blocked, not as a test version.
            If m_Registration Is Nothing Then Return DalraRel.SybeVel6.Plugin.RegistrationMode.Blocked
            Return m_Registration.RegistrierungsModus
        End Get
    End Property

    Public ReadOnly Property Testdauer() As Long
        Get
            If m_Registration Is Nothing Then Return 0
            Return m_Registration.Testdauer
        End Get
    End Property

    Public ReadOnly Property Testversuche() As Long
        Get
            If m_Registration Is Nothing Then Return 0
            Return m_Registration.Testversuche
        End Get
    End Property

    Public Property HinweisTestVersion() As String
        Get
            ' Without a library object the getter returns a fixed text and the setter silently
            ' does nothing.
            If m_Registration Is Nothing Then Return ResSybeVel.txtNoDalraRelRegistration
            Return m_Registration.HinweisTestVersion
        End Get
        Set(ByVal value As String)
            If m_Registration Is Nothing Then Return
            m_Registration.HinweisTestVersion = value
        End Set
    End Property

    Public ReadOnly Property Lizenztyp() As String
        Get
            If m_Registration Is Nothing Then Return ResSybeVel.txtNotRegistered
            ' Only test, workstation and company modes have their own text; any other mode,
            ' including blocked, reads as not registered.
            Select Case m_Registration.RegistrierungsModus
                Case MSReg4Lib.clMSReg4Lib.enmRegistrierungsModus.Testversion
                    Return ResSybeVel.txtTestVersion ' "Testversion"
                Case MSReg4Lib.clMSReg4Lib.enmRegistrierungsModus.EinzelplatzLizenz
                    Return ResSybeVel.txtWorkstationLicense ' "Einzelplatzlizenz"
                Case MSReg4Lib.clMSReg4Lib.enmRegistrierungsModus.Firmenlizenz
                    Return ResSybeVel.txtCompanyLicense ' "Firmenlizenz"
                Case Else
                    Return ResSybeVel.txtNotRegistered
            End Select
        End Get
    End Property

    Public ReadOnly Property Systemnummer() As String
        Get
            If m_Registration Is Nothing Then Return String.Empty
            Return m_Registration.Systemnummer
        End Get
    End Property

    Public ReadOnly Property Lizenznummer() As String
        Get
            If m_Registration Is Nothing Then Return String.Empty
            ' Example: short code "ABCD" with digits "1234" gives "ABCD-1234".
            Return m_Registration.LizenzKuerzel & "-" & m_Registration.LizenzZiffern
        End Get
    End Property

    Public ReadOnly Property ProductName() As String
        Get
            If m_Registration Is Nothing Then Return String.Empty
            ' When the short code matches no license key, the first product name is returned
            ' instead of an empty string.
            Dim idx As Integer = GetIndexOfLicense()
            If idx = -1 Then
                If m_aProduktNamen.Length > 0 Then
                    Return m_aProduktNamen(0)
                Else
                    Return String.Empty
                End If
            Else
                Return m_aProduktNamen(idx)
            End If
        End Get
    End Property

    Public ReadOnly Property Registriercode() As String
        Get
            If m_Registration Is Nothing Then Return String.Empty
            Return m_Registration.RegCodeEingabe
        End Get
    End Property

    Public ReadOnly Property IsTimeLimited() As Boolean
        Get
            If m_Registration Is Nothing Then Return False
            Return m_Registration.IstZeitBegrenzt
        End Get
    End Property

    Public ReadOnly Property TimeLimit() As Date
        Get
            ' Fixed fallback date; the matching IsTimeLimited fallback is False, so callers
            ' checking that first never rely on it.
            If m_Registration Is Nothing Then Return New Date(2010, 1, 1)
            Return m_Registration.ZeitGrenze
        End Get
    End Property

    Public Sub RegistrierungEingeben()
        If m_Registration Is Nothing Then Return
        m_Registration.RegistrierungEingeben()
    End Sub

    ''' <summary>
    ''' Reloads the registration on every call, then opens the dialog for a test or blocked mode and
    ''' returns Blocked only if it stays blocked. A licensed mode is then checked against
    ''' BaseProductVersion. Any exception, including a Nothing library object after a failed init,
    ''' shows a message and yields Blocked.
    ''' </summary>
    Public Function checkRegistrierung() As RegistrationMode
        Try
            With m_Registration
                .ProduktNamen = m_aProduktNamen
                .ProduktLizenzen = m_aProduktLizenzen
                .Name = m_sAnwendung.Substring(Val(m_sAnwendung.Chars(0)), Val(m_sAnwendung.Chars(1)))
                .RegistrierungLaden()
                If .RegistrierungsModus = MSReg4Lib.clMSReg4Lib.enmRegistrierungsModus.Blockiert Or _
                   .RegistrierungsModus = MSReg4Lib.clMSReg4Lib.enmRegistrierungsModus.Testversion Then
                    ' Registrieren...
                    .RegistrierungEingeben()
                    If .RegistrierungsModus = MSReg4Lib.clMSReg4Lib.enmRegistrierungsModus.Blockiert Then
                        Return DalraRel.SybeVel6.Plugin.RegistrationMode.Blocked
                    End If
                Else
                    ' Reached only for modes other than blocked or test version, i.e. an entered
                    ' license whose table row must fit the base product version.
                    If Not IsVersionCompatible(m_sBaseProductVersion) Then
                        MsgBox(String.Format(ResSybeVel.msgLicenseNotCompatibleToProductVersion, ProductName, Lizenznummer, m_sBaseProductName, m_sBaseProductVersion), MsgBoxStyle.Exclamation)
                        ' The incompatible license data is blanked before the dialog reopens; if
                        ' the mode is still blocked afterwards, Blocked is returned.
                        .LizenzKuerzel = String.Empty
                        .LizenzZiffern = String.Empty
                        .RegCodeEingabe = String.Empty
                        .RegistrierungEingeben()
                        If .RegistrierungsModus = MSReg4Lib.clMSReg4Lib.enmRegistrierungsModus.Blockiert Then
                            Return DalraRel.SybeVel6.Plugin.RegistrationMode.Blocked
                        End If
                    End If
                End If
            End With
            ' After a test-version dialog the mode may still be test version, which is returned as
            ' is.
            Return m_Registration.RegistrierungsModus
        Catch ex As Exception
            MsgBox(ResSybeVel.errUnableToInitRegistration & vbNewLine & ex.Message)
            Return DalraRel.SybeVel6.Plugin.RegistrationMode.Blocked
        End Try
    End Function

    ''' <summary>
    ''' Swaps in sDemoMsg for one check and restores the previous text. checkRegistrierung catches
    ''' its own exceptions, so the restore runs, but m_Registration is read here outside any Try, so
    ''' a Nothing object throws to the caller.
    ''' </summary>
    Public Function checkRegistrierung(ByVal sDemoMsg As String) As RegistrationMode
        Dim _previous As String
        _previous = m_Registration.HinweisTestVersion
        m_Registration.HinweisTestVersion = sDemoMsg
        checkRegistrierung = checkRegistrierung()
        m_Registration.HinweisTestVersion = _previous
    End Function

    ''' <summary>
    ''' Unlike checkRegistrierung, this does not call RegistrierungLaden and uses the already loaded
    ''' state. It opens the dialog only when blocked, so a test version passes straight through, and
    ''' it skips the version check.
    ''' </summary>
    Public Function checkRegistrierung2() As RegistrationMode
        Try
            With m_Registration
                .ProduktNamen = m_aProduktNamen
                .ProduktLizenzen = m_aProduktLizenzen
                .Name = m_sAnwendung.Substring(Val(m_sAnwendung.Chars(0)), Val(m_sAnwendung.Chars(1)))
                If .RegistrierungsModus = MSReg4Lib.clMSReg4Lib.enmRegistrierungsModus.Blockiert Then
                    ' Registrieren...
                    .RegistrierungEingeben()
                    If .RegistrierungsModus = MSReg4Lib.clMSReg4Lib.enmRegistrierungsModus.Blockiert Then
                        Return DalraRel.SybeVel6.Plugin.RegistrationMode.Blocked
                    End If
                End If
            End With
            Return m_Registration.RegistrierungsModus
        Catch ex As Exception
            MsgBox(ResSybeVel.errUnableToInitRegistration & vbNewLine & ex.Message)
            Return DalraRel.SybeVel6.Plugin.RegistrationMode.Blocked
        End Try
    End Function

    ''' <summary>
    ''' Same temporary swap of the demo text as the one-argument checkRegistrierung.
    ''' </summary>
    Public Function checkRegistrierung2(ByVal sDemoMsg As String) As RegistrationMode
        Dim _previous As String
        _previous = m_Registration.HinweisTestVersion
        m_Registration.HinweisTestVersion = sDemoMsg
        checkRegistrierung2 = checkRegistrierung2()
        m_Registration.HinweisTestVersion = _previous
    End Function

    ''' <summary>
    ''' Maps the license short code to a table index, or -1. Only four-character codes qualify.
    ''' </summary>
    Private Function GetIndexOfLicense() As Integer
        If m_Registration Is Nothing Then Return -1

        If m_Registration.LizenzKuerzel.Length <> 4 Then Return -1
        Dim q As String = ""

        ' The character codes of the second and third characters are joined as decimal text; e.g.
        ' codes 65 and 66 give "6566".
        q = Asc(m_Registration.LizenzKuerzel.Substring(1, 1)) & Asc(m_Registration.LizenzKuerzel.Substring(2, 1))

        ' The first matching entry wins, so a key listed twice resolves to its earlier index.
        For idx As Integer = 0 To m_aProduktLizenzen.Length - 1
            If String.Compare(m_aProduktLizenzen(idx), q, True) = 0 Then
                Return idx
            End If
        Next

        Return -1
    End Function

    ''' <summary>
    ''' The empty test reads m_sBaseProductVersion while the prefix test uses sVersion;
    ''' checkRegistrierung passes that same field, so both agree. An unknown license is
    ''' incompatible.
    ''' </summary>
    Private Function IsVersionCompatible(ByVal sVersion As String) As Boolean
        If String.IsNullOrEmpty(m_sBaseProductVersion) Then Return True

        Dim idx As Integer = GetIndexOfLicense()
        If idx = -1 Then Return False

        ' A row may list several versions separated by semicolons, spaces or commas; empty pieces
        ' are dropped.
        Dim _aValidProductVersions() As String = m_aProduktVersionen(idx).Split("; ,".ToCharArray(), System.StringSplitOptions.RemoveEmptyEntries)
        If _aValidProductVersions.Length = 0 Then Return True

        For idx = 0 To _aValidProductVersions.Length - 1
            ' Prefix match on the trimmed version: for row "20", base version " 20.3 " trims to
            ' "20.3", which starts with "20", giving True; "21.0" gives False.
            If sVersion.Trim().IndexOf(_aValidProductVersions(idx)) = 0 Then
                Return True
            End If
        Next
        Return False
    End Function
End Class 'Registration
