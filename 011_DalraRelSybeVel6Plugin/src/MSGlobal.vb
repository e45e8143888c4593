' Shared helper routines for array and number formatting, tracing with caller details, turning
' module enum values into resource texts and filling them into control trees, error reporting, and
' working out the product name and runtime details. Several helpers catch their exceptions and
' pass them to ErrorMsgBox. ErrorMsgBox traces through WriteACTEventLog and then shows a message
' box titled with ProductDisplayName. That title is only filled by callers of the property setter.
' GetProductDisplayName falls back to an XML config file beside the entry or executing assembly
' when the registration mode is neither Standard nor Company.
Imports Act.Framework
Imports Act.Shared.Diagnostics
Imports Act.Shared.Collections

Public Class MSGlobal

    ''' <summary>
    ''' Shared backing field, so one value serves the whole process; ErrorMsgBox uses it as the
    ''' title of its message box.
    ''' </summary>
    Private Shared m_sProductDisplayName As String

    Public Shared Property ProductDisplayName() As String
        Get
            Return m_sProductDisplayName
        End Get
        Set(ByVal value As String)
            m_sProductDisplayName = value
        End Set
    End Property

    ''' <summary>
    ''' Returns a new array without every entry equal to item, using culture-sensitive
    ''' String.CompareTo, and keeps the original order. When item is Nothing, it drops the Nothing
    ''' entries instead. Example: {"a","b","a"} with "a" gives {"b"}. It returns Nothing when the
    ''' input is Nothing or when no entry survives, so callers must test for Nothing rather than for
    ''' length zero.
    ''' </summary>
    Public Shared Function removeItem(ByVal array() As String, ByVal item As String) As String()
        Try
            If array Is Nothing Then Return Nothing

            Dim tempArray() As String = Nothing

            If item IsNot Nothing Then
                ' Writing into a clone leaves the caller's array untouched. Survivors are packed
                ' toward the front at tempPosition, which never runs ahead of counter.
                tempArray = array.Clone
                Dim tempPosition As Integer = 0
                For counter As Integer = 0 To array.Length - 1
                    ' String.CompareTo against a Nothing element returns a positive value, so
                    ' Nothing entries are kept in this branch.
                    If item.CompareTo(array(counter)) <> 0 Then
                        tempArray(tempPosition) = array(counter)
                        tempPosition += 1
                    End If
                Next

                ' Trims the buffer to the survivors; with none left, the result is Nothing, not an
                ' empty array.
                If tempPosition <> 0 Then
                    ReDim Preserve tempArray(tempPosition - 1)
                Else
                    tempArray = Nothing
                End If
            Else
                ' Same compaction as above, but dropping Nothing entries: {"x",Nothing,"y"}
                ' becomes {"x","y"}.
                tempArray = array.Clone
                Dim tempPosition As Integer = 0
                For counter As Integer = 0 To array.Length - 1
                    If array(counter) IsNot Nothing Then
                        tempArray(tempPosition) = array(counter)
                        tempPosition += 1
                    End If
                Next

                If tempPosition <> 0 Then
                    ReDim Preserve tempArray(tempPosition - 1)
                Else
                    tempArray = Nothing
                End If
            End If

            Return tempArray

        Catch ex As Exception
            ErrorMsgBox(ex)
            ' On failure, the original array is handed back unchanged after the error box.
            Return array
        End Try
    End Function

    ''' <summary>
    ''' Converts text to an Integer and returns 0 for non-numeric or Nothing input. IsNumeric also
    ''' accepts decimals and values outside the Integer range. "2.5" becomes 2 through CInt's
    ''' banker's rounding. "3000000000" passes IsNumeric but overflows CInt, so the error box is
    ''' shown and 0 is returned.
    ''' </summary>
    Public Shared Function getNumber(ByVal sNumber As String) As Integer
        Try
            If IsNumeric(sNumber) Then Return CInt(sNumber)
            Return 0

        Catch ex As Exception
            ErrorMsgBox(ex)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Builds a run of lStellen zero characters, e.g. 3 gives "000". Zero or negative counts give
    ''' an empty string because the loop body never runs.
    ''' </summary>
    Public Shared Function Nullen(ByVal lStellen As Integer) As String
        Try
            Dim sTemp As String = String.Empty
            For i As Integer = 1 To lStellen
                sTemp = sTemp & "0"
            Next
            Return sTemp

        Catch ex As Exception
            ErrorMsgBox(ex)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Zero-pads by using the zeros as a custom numeric format: (7, 3) gives "007" and (-7, 3)
    ''' gives "-007". (12345, 3) gives "12345", since the format never truncates. With length 0 the
    ''' format is empty, and ToString falls back to the general format.
    ''' </summary>
    Public Shared Function formatNumber(ByVal number As Integer, ByVal length As Integer) As String
        Return number.ToString(Nullen(length))
    End Function

    ''' <summary>
    ''' Only exactly 1 takes the singular text; 0, negatives and larger counts take the plural.
    ''' Example: (0, "file", "files") gives "0 files".
    ''' </summary>
    Public Shared Function singularPlural(ByVal Number As Integer, ByVal sSingular As String, ByVal sPlural As String) As String
        Try
            If Number = 1 Then
                Return CStr(Number) + " " + sSingular
            Else
                Return CStr(Number) + " " + sPlural
            End If

        Catch ex As Exception
            MsgBox("Fehler bei der Function singularPlural!" & vbNewLine & vbNewLine & ex.Message)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Writes a trace entry headed by the class and method of the immediate caller, and appends the
    ''' full exception text when one is passed.
    ''' </summary>
    Public Shared Sub WriteACTEventLog(ByVal eltType As EventLogEntryType, ByVal Message As String, Optional ByVal OptEx As Exception = Nothing)

        ' Frame 1 is whoever called this Sub. When ErrorMsgBox is the caller, the header therefore
        ' names ErrorMsgBox, which is why ErrorMsgBox adds its own caller's location to the
        ' message text.
        Dim stFrame As StackFrame = New StackFrame(1)
        Dim MyMessage As String = "Class: " + stFrame.GetMethod().ReflectedType.FullName
        MyMessage += vbNewLine + "Method: " + stFrame.GetMethod().Name
        MyMessage += vbNewLine + Message

        If Not OptEx Is Nothing Then
            MyMessage += vbNewLine + "Exception: " + OptEx.ToString
        End If

        ' Only failures inside the trace call are swallowed; building the message above happens
        ' outside this guard.
        Try
            ' Information, Error and Warning map to the matching trace levels; any other entry
            ' type, such as the audit types, is written as Verbose.
            Select Case eltType
                Case System.Diagnostics.EventLogEntryType.Information
                    Trace.WriteLine(MyMessage, TraceCategory.Application, TraceLevel.Info)
                Case System.Diagnostics.EventLogEntryType.Error
                    Trace.WriteLine(MyMessage, TraceCategory.Application, TraceLevel.Error)
                Case System.Diagnostics.EventLogEntryType.Warning
                    Trace.WriteLine(MyMessage, TraceCategory.Application, TraceLevel.Warning)
                Case Else
                    Trace.WriteLine(MyMessage, TraceCategory.Application, TraceLevel.Verbose)
            End Select
        Catch ex As Exception
        End Try
    End Sub

#Region " Display-Functions "

    ''' <summary>
    ''' Modules that can be turned into resource texts. Both lookups below need a new case whenever
    ''' a member is added here.
    ''' </summary>
    Public Enum enmModule
        ACTRemote
        ACTPlus
        ACTReplace
        AutoNum
        BrowserTab
        UmkreisSuche
        SchnellSuche
        AutoData
        TipTap
        KundenInfo
    End Enum

    ''' <summary>
    ''' Returns the resource display text for a module. The Case Else branch is reached by integers
    ''' cast to enmModule outside the defined members, or by members added without a matching case.
    ''' In that case it shows a box and returns "Unknown".
    ''' </summary>
    Public Shared Function GetModuleDisplayName(ByVal lModule As enmModule) As String
        Select Case lModule
            Case enmModule.ACTRemote
                Return ResSybeVel.dnACTRemote
            Case enmModule.ACTPlus
                Return ResSybeVel.dnACTPlus
            Case enmModule.ACTReplace
                Return ResSybeVel.dnACTReplace
            Case enmModule.AutoNum
                Return ResSybeVel.dnAutoNum
            Case enmModule.BrowserTab
                Return ResSybeVel.dnBrowserTab
            Case enmModule.SchnellSuche
                Return ResSybeVel.dnSchnellSuche
            Case enmModule.UmkreisSuche
                Return ResSybeVel.dnUmkreisSuche
            Case enmModule.AutoData
                Return ResSybeVel.dnAutoData
            Case enmModule.TipTap
                Return ResSybeVel.dnTipTap
            Case enmModule.KundenInfo
                Return ResSybeVel.dnKundenInfo
            Case Else
                MsgBox("Not implemented: " & lModule.ToString)
                Return "Unknown"
        End Select
    End Function

    ''' <summary>
    ''' Same mapping as GetModuleDisplayName, but to a separate set of resource entries, with the
    ''' same fallback for unmapped values.
    ''' </summary>
    Public Shared Function GetModuleName(ByVal lModule As enmModule) As String
        Select Case lModule
            Case enmModule.ACTRemote
                Return ResSybeVel.modACTRemote
            Case enmModule.ACTPlus
                Return ResSybeVel.modACTPlus
            Case enmModule.ACTReplace
                Return ResSybeVel.modACTReplace
            Case enmModule.AutoNum
                Return ResSybeVel.modAutoNum
            Case enmModule.BrowserTab
                Return ResSybeVel.modBrowserTab
            Case enmModule.SchnellSuche
                Return ResSybeVel.modSchnellSuche
            Case enmModule.UmkreisSuche
                Return ResSybeVel.modUmkreisSuche
            Case enmModule.AutoData
                Return ResSybeVel.modAutoData
            Case enmModule.TipTap
                Return ResSybeVel.modTipTap
            Case enmModule.KundenInfo
                Return ResSybeVel.modKundenInfo
            Case Else
                MsgBox("Not implemented: " & lModule.ToString)
                Return "Unknown"
        End Select
    End Function

    ''' <summary>
    ''' Treats Text as a composite format string, so "{0}" is replaced by the module's display name.
    ''' A text with an unmatched brace throws FormatException, and this method does not catch it.
    ''' </summary>
    Private Shared Function InsertDisplayName(ByVal lModule As enmModule, ByVal Text As String) As String
        Return String.Format(Text, GetModuleDisplayName(lModule))
    End Function

    ''' <summary>
    ''' Rewrites the Text of the control and of all its descendants, depth first, and ignores
    ''' Nothing. A caption such as "Settings for {0}" becomes "Settings for " followed by the
    ''' display name. A second call then finds no placeholder left.
    ''' </summary>
    Public Shared Sub InsertDisplayName(ByVal lModule As enmModule, ByVal oControl As Control)
        If oControl Is Nothing Then Exit Sub

        'Display anstatt Module einsetzen
        oControl.Text = InsertDisplayName(lModule, oControl.Text)

        For lIndex As Integer = 0 To oControl.Controls.Count - 1
            InsertDisplayName(lModule, oControl.Controls(lIndex))
        Next
    End Sub

    ''' <summary>
    ''' Central error report: traces the exception with its origin, then shows a message box in
    ''' every case.
    ''' </summary>
    Public Shared Sub ErrorMsgBox(ByVal ex As Exception)
        Dim sLocInformation As String = String.Empty

        Try
            ' Frame 1 is the method that called ErrorMsgBox. A call from getNumber yields text
            ' like "(<source label>: MSGlobal.getNumber)".
            Dim StFrame As StackFrame = New StackFrame(1)
            sLocInformation = String.Format("({0}: {1}.{2})", ResSybeVel.txtSource, StFrame.GetMethod().ReflectedType.Name, StFrame.GetMethod().Name)
            WriteACTEventLog(EventLogEntryType.Error, ResSybeVel.errUnexpectedErrorOccurred + vbNewLine + sLocInformation + vbNewLine + ex.ToString)
        Catch tex As Exception
        End Try
        ' Sits outside the Try, so the user is told even when building the location or tracing
        ' throws. In that case sLocInformation may still be empty.
        MsgBox(ResSybeVel.errUnexpectedErrorOccurred + vbNewLine + ex.Message + vbNewLine + sLocInformation, MsgBoxStyle.Exclamation, ProductDisplayName)
    End Sub

#End Region

#Region " Registration Information "

    ''' <summary>
    ''' Picks the product name for a registration; with no registration, the default product name is
    ''' returned.
    ''' </summary>
    Public Shared Function GetProductDisplayName(ByVal oRegistration As Registration) As String
        If oRegistration Is Nothing Then Return ResSybeVel.ProductNameSybeVel

        ' For Standard and Company modes, the registered product name is searched
        ' case-insensitively for known product strings in this order. The first hit decides, so a
        ' name containing several of them maps by the earliest check. No hit gives the default
        ' name.
        If oRegistration.RegistrierungsModus = RegistrationMode.Standard Or oRegistration.RegistrierungsModus = RegistrationMode.Company Then
            If oRegistration.ProductName.ToLower.IndexOf(ResSybeVel.ProductNameSybeVel.ToLower) >= 0 Then Return ResSybeVel.ProductNameSybeVel
            If oRegistration.ProductName.ToLower.IndexOf(ResSybeVel.ProductNameMSAddonRentPackage.ToLower) >= 0 Then Return ResSybeVel.ProductNameSybeVel
            If oRegistration.ProductName.ToLower.IndexOf(ResSybeVel.ProductNameACTEnterprise.ToLower) >= 0 Then Return ResSybeVel.ProductNameACTEnterprise
            If oRegistration.ProductName.ToLower.IndexOf(ResSybeVel.ProductNameACTEnterpriseComponents.ToLower) >= 0 Then Return ResSybeVel.ProductNameACTEnterprise
            If oRegistration.ProductName.ToLower.IndexOf(ResSybeVel.ProductNameSybeVelPlus.ToLower) >= 0 Then Return ResSybeVel.ProductNameSybeVelPlus
            If oRegistration.ProductName.ToLower.IndexOf(ResSybeVel.ProductNameSybeVelPlusComponents.ToLower) >= 0 Then Return ResSybeVel.ProductNameSybeVelPlus
            Return ResSybeVel.ProductNameSybeVel
        End If

        ' Other modes start from the default and let the config file override it. This local
        ' shadows the shared ProductDisplayName property, which stays unchanged.
        Dim ProductDisplayName As String = ResSybeVel.ProductNameSybeVel
        TryGetProductDisplayNameFromMSRegLibConfigFile(ProductDisplayName)
        Return ProductDisplayName

    End Function

#End Region

#Region " .NET Framework Version Information "

    ''' <summary>
    ''' läßt man die aktuelle Prozeß-Instanz unter einer bestimmten .NET Framwork-Version laufen, 
    ''' kann man über die Environment.Version-Eigenschaft nicht feststellen, welches .NET Framework installiert ist
    ''' das o.a. Verfahren verwendet, das Development in .NET 4.x einzusehen
    ''' <remarks>siehe auch: http://msdn.microsoft.com/en-us/library/vstudio/hh925568(v=vs.110).aspx</remarks>
    ''' <returns>die installierte .NET CLR Version als System.Version</returns>
    ''' </summary>
    Public Shared Function GetCurrentNETCLRVersion() As Version
        ' Runtimes with a major version below 4 report their version as is.
        Select Case System.Environment.Version.Major
            Case 1, 2, 3
                Return System.Environment.Version
            Case 4
                Dim sInfo As String
                Dim vInfo As Object
                Dim iInfo As Integer
                '
                ' Environment.Version reportiert in .NET 4.x immer oder noch Version 4.0.30319...
                '
                sInfo = "HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\NET Framework Setup\NDP\v4\Client"
                ' Registry.GetValue returns the given default, here Nothing, when the key or the
                ' value is absent; that Nothing drives the fallbacks below.
                vInfo = Microsoft.Win32.Registry.GetValue(sInfo, "Release", Nothing)
                If vInfo Is Nothing Then
                    ' Version 4.0 is installed.
                    sInfo = "HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\NET Framework Setup\NDP\v4\Client"
                    ' Without a Release value, the Version string is parsed directly. New Version
                    ' throws on text that is not dotted numbers, and nothing here catches that.
                    vInfo = Microsoft.Win32.Registry.GetValue(sInfo, "Version", Nothing)
                    If vInfo Is Nothing Then
                        '
                        ' UNTESTED Fall-Back:
                        '
                        Return System.Environment.Version
                    Else
                        sInfo = vInfo.ToString
                        Return New Version(sInfo)
                    End If
                Else
                    sInfo = vInfo.ToString
                    ' A Release value that is not an integer falls back to Environment.Version;
                    ' otherwise iInfo holds the parsed number for the lookup below.
                    If Not Int32.TryParse(sInfo, iInfo) Then
                        '
                        ' UNTESTED Fall-Back:
                        '
                        Return System.Environment.Version
                    End If
                End If

                '
                ' die RELEASE Werte sind nicht dokumentiert
                '
                Select Case iInfo
                    ' Known Release numbers map to version text; e.g. 461808 gives "4.7.2" and so
                    ' Version 4.7.2. Values below the lowest listed number return
                    ' Environment.Version.
                    Case < 378389
                        '
                        ' UNTESTED Fall-Back:
                        '
                        Return System.Environment.Version
                    Case = 378389
                        sInfo = "4.5"
                    Case = 378675
                        sInfo = "4.5.1" ' auf Windows 8.1 oder Windows Server 2012 R2
                    Case = 378758
                        sInfo = "4.5.1" ' auf allen anderen Betriebssysteme, z.B. Windows 8 obwohl ist VS 2013 installiert
                    Case = 379893
                        sInfo = "4.5.2"

                        '
                        ' Die .NET Framework-Versionen 4.6, 4.6.1, 4.6.2, 4.7, 4.7.1, 4.7.2 und 4.8 teilen eines Registrierungsschlüssel wert 
                        '   .NET Framework 4.6
                        '       Releasewert 393295: Windows 10; alle anderen Betriebssysteme (einschließlich Windows Server 2016) 
                        '       Releasewert 393297: beispielsweise Windows 8.1 
                    Case = 393295
                        sInfo = "4.6"
                    Case = 393297
                        sInfo = "4.6"
                        '
                        '   .NET Framework 4.6.1
                        '       Releasewert 394254: Windows 10 November Update; alle anderen Betriebssysteme (einschließlich Windows Server 2016) 
                        '       Releasewert 394271: beispielsweise Windows 8.1 
                    Case = 394254
                        sInfo = "4.6.1"
                    Case = 394271
                        sInfo = "4.6.1"
                        '
                        '   .NET Framework 4.6.2
                        '       Releasewert 394802: Windows 10 Anniversary Update; alle anderen Betriebssysteme (einschließlich Windows Server 2016) 
                        '       Releasewert 394806: beispielsweise Windows 8.1 
                    Case = 394802
                        sInfo = "4.6.2"
                    Case = 394806
                        sInfo = "4.6.2"
                        '
                        '   .NET Framework 4.7 
                        '       Releasewert 460798: Windows 10 Creators Update; alle anderen Betriebssysteme 
                        '       Releasewert 460805: beispielsweise Windows 8.1 
                    Case = 460798
                        sInfo = "4.7"
                    Case = 460805
                        sInfo = "4.7"
                        '
                        '   .NET Framework 4.7.1 
                        '       Releasewert 461308: Windows 10 Fall Creators Update; alle anderen Betriebssysteme 
                        '       Releasewert 461310: beispielsweise Windows 8.1 
                    Case = 461308
                        sInfo = "4.7.1"
                    Case = 461310
                        sInfo = "4.7.1"
                        '
                        '   .NET Framework 4.7.2
                        '       Releasewert 461808: Windows 10 April 2018 Update; alle anderen Betriebssysteme 
                        '       Releasewert 461814: beispielsweise Windows 8.1 
                    Case = 461808
                        sInfo = "4.7.2"
                    Case = 461814
                        sInfo = "4.7.2"
                        '
                        '   .NET Framework 4.8, 
                        '       Releasewert 528040
                        '   .NET Framework 4.8 auf Windows 10 Mai 2020 Update 
                        '       Releasewert 528049
                    Case = 528040, 528049, 528372
                        sInfo = "4.8"
                    ' Anything above the highest listed number, e.g. 533000, is reported as 4.8.
                    ' Values between listed numbers that match no case, such as 394000, fall to
                    ' Case Else.
                    Case Is > 528372
                        sInfo = "4.8"
                        '
                        ' UNTESTED Fall-Back:
                        '
                    Case Else
                        Return System.Environment.Version
                End Select
                ' Only reached with sInfo holding one of the version texts set above.
                Return New Version(sInfo)
            Case Else
                '
                ' UNTESTED Fall-Back:
                '
                Return System.Environment.Version
        End Select
    End Function

    ''' <summary>
    ''' Looks for msreglib.dll.config beside the entry assembly, then beside this executing
    ''' assembly. It reads the text of the first ProductDisplayName element under a Configuration
    ''' element. It returns True and overwrites the ByRef argument only when that text is non-empty;
    ''' otherwise the caller's value stays as it was.
    ''' </summary>
    Private Shared Function TryGetProductDisplayNameFromMSRegLibConfigFile(ByRef ProductDisplayName As String) As Boolean
        Dim bolRetval As Boolean = False

        Dim m_Assembly As Reflection.Assembly
        Dim sConfigFileDirectory As String = String.Empty

        ' GetEntryAssembly can be Nothing, e.g. when the process was not started from a managed
        ' executable, so the executing assembly is tried next.
        m_Assembly = System.Reflection.Assembly.GetEntryAssembly
        If m_Assembly IsNot Nothing Then
            sConfigFileDirectory = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(m_Assembly.Location), "msreglib.dll.config")
            If Not System.IO.File.Exists(sConfigFileDirectory) Then sConfigFileDirectory = String.Empty
        End If
        If String.IsNullOrEmpty(sConfigFileDirectory) Then
            m_Assembly = System.Reflection.Assembly.GetExecutingAssembly
            If m_Assembly IsNot Nothing Then
                sConfigFileDirectory = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(m_Assembly.Location), "msreglib.dll.config")
                If Not System.IO.File.Exists(sConfigFileDirectory) Then sConfigFileDirectory = String.Empty
            End If
        End If

        If Not String.IsNullOrEmpty(sConfigFileDirectory) Then
            If System.IO.File.Exists(sConfigFileDirectory) Then
                Dim xmlDocument As New System.Xml.XmlDocument
                ' With no resolver, loading does not fetch external DTDs or entities named in the
                ' file.
                xmlDocument.XmlResolver = Nothing
                Dim xmlNode As System.Xml.XmlNode

                Try
                    xmlDocument.Load(sConfigFileDirectory)
                    ' The leading // lets a Configuration element at any depth match, and
                    ' SelectSingleNode keeps the first ProductDisplayName child found.
                    xmlNode = xmlDocument.DocumentElement.SelectSingleNode("//Configuration/ProductDisplayName")
                Catch ex As Exception
                    ' A missing, locked or malformed file is traced as a warning and reported as
                    ' False rather than raised.
                    ActGlobal.WriteToACTEventLog("SybeVel", EventLogEntryType.Warning, String.Format("Problem with file '{0}'.", sConfigFileDirectory) & vbNewLine & ex.ToString)
                    Return bolRetval
                End Try

                If xmlNode IsNot Nothing Then
                    If xmlNode.InnerText Is Nothing Then Return bolRetval
                    ' An empty element counts as not found, so the caller keeps its default name.
                    If String.IsNullOrEmpty(xmlNode.InnerText) Then Return bolRetval
                    ProductDisplayName = xmlNode.InnerText.ToString
                    bolRetval = True
                End If
            End If

        End If

        Return bolRetval

    End Function

#End Region

    ''' <summary>
    ''' IntPtr is 8 bytes in a 64-bit process and 4 bytes in a 32-bit one, so this reflects the
    ''' process, not the operating system.
    ''' </summary>
    Public Shared Function IsCurrentProcess64Bit() As Boolean
        If IntPtr.Size = 8 Then Return True

        Return False

    End Function

End Class
