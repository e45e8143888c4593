' Stand-in for the licence library MSReg4Lib (a licence server/check that can't be had here).
' It always refuses: loading a registration leaves it blocked, entering one changes nothing.
' No key is made or accepted; callers get the "no licence, no trial" state.
Namespace MSReg4Lib

    Public Class clMSReg4Lib

        ' Both spellings the callers use stand side by side (011/010: German names, 014: cl* names).
        Public Enum enmRegistrierungsModus
            Blockiert = 0
            Testversion = 1
            EinzelplatzLizenz = 2
            Arbeitsplatzlizenz = 2
            Firmenlizenz = 3
            clEvaluation = 1
            clStandardServer = 2
            clMultiTenant = 3
        End Enum

        Public Property ProduktNamen As String()
        Public Property ProduktLizenzen As String()
        Public Property Name As String = String.Empty
        Public Property HinweisTestVersion As String = String.Empty
        Public Property LizenzKuerzel As String = String.Empty
        Public Property LizenzZiffern As String = String.Empty
        Public Property RegCodeEingabe As String = String.Empty

        Private m_Modus As enmRegistrierungsModus = enmRegistrierungsModus.Blockiert
        Public ReadOnly Property RegistrierungsModus As enmRegistrierungsModus
            Get
                Return m_Modus
            End Get
        End Property

        ''' <summary>No trial: no days and no calls left.</summary>
        Public ReadOnly Property Testdauer As Long
            Get
                Return 0
            End Get
        End Property
        Public ReadOnly Property Testversuche As Long
            Get
                Return 0
            End Get
        End Property
        Public ReadOnly Property Systemnummer As String
            Get
                Return String.Empty
            End Get
        End Property
        Public ReadOnly Property IstZeitBegrenzt As Boolean
            Get
                Return False
            End Get
        End Property
        Public ReadOnly Property IsTimeDependentLicence As Boolean
            Get
                Return False
            End Get
        End Property
        Public ReadOnly Property ZeitGrenze As Date
            Get
                Return Date.MinValue
            End Get
        End Property
        Public ReadOnly Property RegCodeGueltigkeit As Date
            Get
                Return Date.MinValue
            End Get
        End Property

        ''' <summary>Loads the stored registration: there is none, so the mode is blocked.</summary>
        Public Sub RegistrierungLaden()
            m_Modus = enmRegistrierungsModus.Blockiert
        End Sub

        ''' <summary>The registration dialog: the stand-in refuses every entry, the mode stays blocked.</summary>
        Public Sub RegistrierungEingeben()
            m_Modus = enmRegistrierungsModus.Blockiert
        End Sub

    End Class

End Namespace
