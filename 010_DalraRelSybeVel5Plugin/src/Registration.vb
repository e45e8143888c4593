' Wraps a clMSReg4Lib licence object for the plugin. init creates it, sets the product names, the
' licence strings and a name cut from the assembly trademark, then loads the stored registration.
' While the object is Nothing, the read-only properties fall back to blocked, empty or
' not-registered values instead of failing. The checkRegistrierung functions apply the same
' settings again and prompt for a code when the test state calls for it; a test that is still
' expired after the prompt becomes RegistrationMode.Blocked.
Imports MSReg4Lib
Imports Act.Shared
Imports Act.Shared.Windows.Forms
Imports MSReg4Lib.clMSReg4Lib


Public Class Registration

	Private m_Registration As clMSReg4Lib
	Private m_sAnwendung As String = "SybeVel5"
	Private m_sAddOnPacket As String = "MSAddOnRentPackage"
	''' <summary>
	''' Field initializers run in declaration order when New is called. If the executing assembly
	''' has no AssemblyTrademarkAttribute, oAnwendung is Nothing and reading Trademark on the next
	''' line throws during construction.
	''' </summary>
	Dim oAnwendung As System.Reflection.AssemblyTrademarkAttribute = System.Attribute.GetCustomAttribute(System.Reflection.Assembly.GetExecutingAssembly, GetType(System.Reflection.AssemblyTrademarkAttribute))
	Dim sAnwendung As String = oAnwendung.Trademark

	Public Sub New()
	End Sub

	Public Sub init(ByVal sDemoMsg As String)
		Try
			m_Registration = New clMSReg4Lib
			With m_Registration
				.ProduktNamen = aProduktNamen
				.ProduktLizenzen = aProduktLizenzen
				' Val of the first character gives the start index and Val of the second gives the
				' length, so a trademark beginning "25" yields five characters starting at index
				' 2. A non-digit character gives 0 for that value.
				.Name = sAnwendung.Substring(Val(sAnwendung(0)), Val(sAnwendung(1)))
				.HinweisTestVersion = sDemoMsg
				.RegistrierungLaden()
			End With
		Catch ex As Exception
			MsgBox("DalraRel Registrierung konnte nicht initialisiert werden." & vbCrLf & vbCrLf & ex.Message)
		End Try
	End Sub


	''' <summary>
	''' This is True as soon as the constructor call in init has succeeded, even if a later step in
	''' init threw and only showed the message box.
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
			If m_Registration Is Nothing Then
				Return RegistrationMode.Blocked
			Else
				Return m_Registration.RegistrierungsModus
			End If
		End Get
	End Property

	Public ReadOnly Property Testdauer() As Long
		Get
			If m_Registration Is Nothing Then
				Return 0
			Else
				Return m_Registration.Testdauer
			End If
		End Get
	End Property

	Public ReadOnly Property Testversuche() As Long
		Get
			If m_Registration Is Nothing Then
				Return 0
			Else
				Return m_Registration.Testversuche
			End If
		End Get
	End Property

	Public Property HinweisTestVersion() As String
		Get
			If m_Registration Is Nothing Then
				Return "Keine DalraRel Registrierung vorhanden."
			Else
				Return m_Registration.HinweisTestVersion
			End If
		End Get
		Set(ByVal sDemoMsg As String)
			If m_Registration Is Nothing Then
			Else
				m_Registration.HinweisTestVersion = sDemoMsg
			End If
		End Set
	End Property

	Public ReadOnly Property Lizenztyp() As String
		Get
			If m_Registration Is Nothing Then
				Return "nicht registriert"
			Else
				' Any mode other than the three licensed ones, including an expired test, is
				' reported as "nicht registriert".
				Select Case m_Registration.RegistrierungsModus
					Case clMSReg4Lib.enmRegistrierungsModus.Testversion
						Return "Testversion"
					Case clMSReg4Lib.enmRegistrierungsModus.Arbeitsplatzlizenz
						Return "Arbeitsplatzlizenz"
					Case clMSReg4Lib.enmRegistrierungsModus.Firmenlizenz
						Return "Firmenlizenz"
					Case Else
						Return "nicht registriert"
				End Select
			End If
		End Get
	End Property

	Public ReadOnly Property Systemnummer() As String
		Get
			If m_Registration Is Nothing Then
				Return String.Empty
			Else
				Return m_Registration.Systemnummer
			End If
		End Get
	End Property

	Public ReadOnly Property Lizenznummer() As String
		Get
			If m_Registration Is Nothing Then
				Return String.Empty
			Else
				' The licence number is the two stored parts joined by a hyphen, for example a
				' short code "AB" and digits "123" give "AB-123".
				Return m_Registration.LizenzKuerzel & "-" & m_Registration.LizenzZiffern
			End If
		End Get
	End Property

	Public ReadOnly Property Registriercode() As String
		Get
			If m_Registration Is Nothing Then
				Return String.Empty
			Else
				Return m_Registration.RegCodeEingabe
			End If
		End Get
	End Property

	Public ReadOnly Property IsTimeLimited() As Boolean
		Get
			If m_Registration Is Nothing Then
				Return False
			Else
				Return m_Registration.o()
			End If
		End Get
	End Property

	Public ReadOnly Property TimeLimit() As DateTime
		Get
			If m_Registration Is Nothing Then
				' A fixed fallback date is returned while init has not created the registration
				' object.
				Return #1/1/2010#
			Else
				Return m_Registration.n()
			End If
		End Get
	End Property

	Public Sub RegistrierungEingeben()
		If m_Registration Is Nothing Then
		Else
			m_Registration.RegistrierungEingeben()
		End If
	End Sub

	''' <summary>
	''' These fields are declared after m_sAnwendung and m_sAddOnPacket, so initializer order gives
	''' this array their values. The names pair up by index with the licence strings on the next
	''' line.
	''' </summary>
	Dim aProduktNamen() As String = New String() {m_sAnwendung, m_sAddOnPacket}
	Dim aProduktLizenzen() As String = New String() {(CStr(117) & CStr(114)).ToString, (CStr(114) & CStr(115)).ToString}

	''' <summary>
	''' The stored registration is reloaded on every call, and the user is prompted for both a
	''' running and an expired test. Without a prior init, the With block on Nothing throws, and the
	''' Catch returns Blocked.
	''' </summary>
	Public Function checkRegistrierung() As RegistrationMode
		Try
			With m_Registration

				.ProduktNamen = aProduktNamen
				.ProduktLizenzen = aProduktLizenzen
				.Name = sAnwendung.Substring(Val(sAnwendung(0)), Val(sAnwendung(1)))
				.RegistrierungLaden()

				If .RegistrierungsModus = enmRegistrierungsModus.Test_abgelaufen Or .RegistrierungsModus = enmRegistrierungsModus.Testversion Then
					.RegistrierungEingeben()

					' Only a test that is still expired after the prompt is blocked; a running
					' test that stays a test returns its own mode.
					If .RegistrierungsModus = enmRegistrierungsModus.Test_abgelaufen Then
						Return RegistrationMode.Blocked
					End If
				End If
			End With
			Return m_Registration.RegistrierungsModus
		Catch ex As Exception
			MsgBox("Fehler bei der Initialisierung der Registrierung!" & vbCrLf & vbCrLf & ex.ToString)
			Return RegistrationMode.Blocked
		End Try
	End Function

	''' <summary>
	''' init must have run first, because m_Registration is used outside any Try here. The previous
	''' notice is restored afterwards, since the called function catches its own exceptions and
	''' always returns.
	''' </summary>
	Public Function checkRegistrierung(ByVal sDemoMsg As String) As RegistrationMode
		'updates customized test version message
		Dim TestversionAlt As String = m_Registration.HinweisTestVersion
		m_Registration.HinweisTestVersion = sDemoMsg

		checkRegistrierung = Me.checkRegistrierung()

		m_Registration.HinweisTestVersion = TestversionAlt
	End Function

	''' <summary>
	''' Unlike checkRegistrierung, this does not call RegistrierungLaden. It only prompts for an
	''' expired test and works on the mode already loaded.
	''' </summary>
	Public Function checkRegistrierung2() As RegistrationMode
		Try
			With m_Registration

				.ProduktNamen = aProduktNamen
				.ProduktLizenzen = aProduktLizenzen
				.Name = sAnwendung.Substring(Val(sAnwendung(0)), Val(sAnwendung(1)))

				If .RegistrierungsModus = enmRegistrierungsModus.Test_abgelaufen Then
					.RegistrierungEingeben()
					If .RegistrierungsModus = enmRegistrierungsModus.Test_abgelaufen Then
						Return RegistrationMode.Blocked
					End If
				End If
			End With
			Return m_Registration.RegistrierungsModus
		Catch ex As Exception
			MsgBox("Fehler bei der Initialisierung der Registrierung!" & vbCrLf & vbCrLf & ex.Message)
			Return RegistrationMode.Blocked
		End Try
	End Function

	Public Function checkRegistrierung2(ByVal sDemoMsg As String) As RegistrationMode
		'updates customized test version message
		Dim TestversionAlt As String = m_Registration.HinweisTestVersion
		m_Registration.HinweisTestVersion = sDemoMsg

		checkRegistrierung2 = Me.checkRegistrierung()

		m_Registration.HinweisTestVersion = TestversionAlt
	End Function

End Class
