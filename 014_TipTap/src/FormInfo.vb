' Fills an About dialog for the running assembly and offers an update check. On load it reads the
' assembly's attributes, its referenced assemblies and the global registration object, and writes
' them as name and value rows into two list views. The list views are sized only after all rows
' exist. Hovering over a row's selection puts the row into a tooltip, and clicking a row copies
' its value to the clipboard. The update button downloads a web page, reads a version number from
' it and compares it with the running assembly's version.
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

Public Class FormInfo

    ''' <summary>
    ''' Serves both as the page the update check downloads and searches, and as the page opened when
    ''' the user accepts a newer version.
    ''' </summary>
    Private Const cWebSite As String = "https://www.vendor-site.example/m_sybevel_funktion_tiptap2.htm"

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Set after InitializeComponent so it replaces any icon the designer code assigned.
        Me.Icon = GlobalRes.iconTipTap
    End Sub

    Private Sub frmInfo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '=====================================================================================
        Dim oAssembly As Assembly
        Dim oAssemblyRef As AssemblyName
        Dim oCustomAttributeGUID As GuidAttribute
        Dim oProductAttribute As AssemblyProductAttribute
        Dim oTitleAttribute As AssemblyTitleAttribute
        Dim oCopyrightAttribute As AssemblyCopyrightAttribute
        Dim oCompanyAttribute As AssemblyCompanyAttribute
        Dim oTrademarkAttribute As AssemblyTrademarkAttribute
        Dim oDescriptionAttribute As AssemblyDescriptionAttribute
        Dim oDebuggableAttribute As DebuggableAttribute
        Dim oCLSAttribute As CLSCompliantAttribute
        Dim sLocation As String
        Dim sV As String
        '=====================================================================================
        oAssembly = Assembly.GetExecutingAssembly
        ' Each lookup yields Nothing when the assembly carries no attribute of that type; only the
        ' Debuggable read below sits in a Try.
        oCopyrightAttribute = DirectCast(Attribute.GetCustomAttribute(oAssembly, GetType(AssemblyCopyrightAttribute)), AssemblyCopyrightAttribute)
        oDescriptionAttribute = DirectCast(Attribute.GetCustomAttribute(oAssembly, GetType(AssemblyDescriptionAttribute)), AssemblyDescriptionAttribute)
        oCompanyAttribute = DirectCast(Attribute.GetCustomAttribute(oAssembly, GetType(AssemblyCompanyAttribute)), AssemblyCompanyAttribute)
        oTrademarkAttribute = DirectCast(Attribute.GetCustomAttribute(oAssembly, GetType(AssemblyTrademarkAttribute)), AssemblyTrademarkAttribute)
        oProductAttribute = DirectCast(Attribute.GetCustomAttribute(oAssembly, GetType(AssemblyProductAttribute)), AssemblyProductAttribute)
        oTitleAttribute = DirectCast(Attribute.GetCustomAttribute(oAssembly, GetType(AssemblyTitleAttribute)), AssemblyTitleAttribute)
        oCustomAttributeGUID = DirectCast(Attribute.GetCustomAttribute(oAssembly, GetType(GuidAttribute)), GuidAttribute)
        oDebuggableAttribute = DirectCast(Attribute.GetCustomAttribute(oAssembly, GetType(DebuggableAttribute)), DebuggableAttribute)
        oCLSAttribute = DirectCast(Attribute.GetCustomAttribute(oAssembly, GetType(CLSCompliantAttribute)), CLSCompliantAttribute)
        '==================================================================================
        Me.Text = String.Format(GlobalRes.txtInfoAbout, oCompanyAttribute.Company, oProductAttribute.Product)
        ' The caption combines company and product through the format resource, while the label
        ' shows the product alone; the version text comes from the assembly name's version.
        Me.lbProdukt.Text = oProductAttribute.Product
        Me.txbVersion.Text = String.Format(GlobalRes.txtVersion, oAssembly.GetName.Version.ToString)
        Me.lbCopyright.Text = String.Format(GlobalRes.txtCopyright, oCopyrightAttribute.Copyright())

        '===================================================================================
        ' Version details in the listview 
        '===================================================================================
        PrintDetails(".NET-Assembly", oAssembly.FullName)
        ' Rows appear in the order added, each with a name column and a value column; the click
        ' and tooltip handlers rely on that two-column shape.
        PrintDetails("Program folder", oAssembly.Location)
        PrintDetails("Program GUID", oCustomAttributeGUID.Value.ToString)
        PrintDetails("Compiled Framework", oAssembly.ImageRuntimeVersion)
        PrintDetails("Running Framework", Environment.Version.ToString)
        Try
            ' If the assembly has no DebuggableAttribute the read throws, the exception is dropped
            ' and the Debuggable row is simply left out.
            PrintDetails("Debuggable", oDebuggableAttribute.IsJITTrackingEnabled.ToString)
        Catch ex As Exception
        End Try

        ' Print referenced assemblies
        ' and check actually loaded assembly versions
        For Each oAssemblyRef In oAssembly.GetReferencedAssemblies
            Try
                sLocation = Assembly.Load(oAssemblyRef.FullName).Location
                sV = Assembly.Load(oAssemblyRef.FullName).GetName.Version.ToString
            Catch ex As Exception
                ' On a load failure the location column carries the exception message and the
                ' version is empty, so both rows are still written.
                sLocation = ex.Message
                sV = String.Empty
            End Try

            PrintDetails("Ref. Assembly", String.Format("{0} {1}", oAssemblyRef.Version, oAssemblyRef.Name))
            PrintDetails("Gel. Assembly", String.Format("{0} {1}", sV, sLocation))
        Next
        '===================================================================================
        ' Registrierung/Lizenzdetails im Listview ausgeben
        '===================================================================================
        If g_Registration IsNot Nothing Then
            ' With no registration object the license list stays empty, and a mode other than
            ' these three also adds no rows.
            Select Case g_Registration.RegistrierungsModus
                Case MSReg4Lib.clMSReg4Lib.enmRegistrierungsModus.clEvaluation
                    PrintRegistrierung(GlobalRes.txtLicenseType, "Testversion")
                    PrintRegistrierung(GlobalRes.txtRemainingDuration, g_Registration.Testdauer.ToString)
                    PrintRegistrierung(GlobalRes.txtRemainingExecutions, g_Registration.Testversuche.ToString)
                    PrintRegistrierung(GlobalRes.txtComment, g_Registration.HinweisTestVersion)
                Case MSReg4Lib.clMSReg4Lib.enmRegistrierungsModus.clStandardServer
                    PrintRegistrierung(GlobalRes.txtLicenseType, "Arbeitsplatzlizenz")
                    PrintRegistrierung(GlobalRes.txtSystemNumber, g_Registration.Systemnummer)
                    ' The license number is the two parts joined by a hyphen, so parts AB and 1234
                    ' give AB-1234.
                    PrintRegistrierung(GlobalRes.txtLicenseNumber, g_Registration.LizenzKuerzel & "-" & g_Registration.LizenzZiffern)
                    PrintRegistrierung(GlobalRes.txtRegistrationCode, g_Registration.RegCodeEingabe)
                    Try
                        ' Only a time-limited license gets an expiry row, formatted as a long
                        ' date; an exception here is shown in a message box and loading continues
                        ' with the column sizing.
                        If g_Registration.IsTimeDependentLicence Then
                            PrintRegistrierung(GlobalRes.txtLicenseRunsUntil, g_Registration.RegCodeGueltigkeit.ToString("D"))
                        End If
                    Catch ex As Exception
                        MsgBox(ex.Message)
                    End Try
                Case MSReg4Lib.clMSReg4Lib.enmRegistrierungsModus.clMultiTenant
                    PrintRegistrierung(GlobalRes.txtLicenseType, "Firmenlizenz")
                    PrintRegistrierung(GlobalRes.txtSystemNumber, g_Registration.Systemnummer)
                    PrintRegistrierung(GlobalRes.txtLicenseNumber, g_Registration.LizenzKuerzel & "-" & g_Registration.LizenzZiffern)
                    PrintRegistrierung(GlobalRes.txtRegistrationCode, g_Registration.RegCodeEingabe)
            End Select
        End If
        '===================================================================================
        ' Automatische Anpassung der Spalten in den beiden Listviews
        '===================================================================================
        AutoSizeListViewColumns(Me.lvProgramDetails)
        ' Called after all rows exist, since the sizing compares item text with header text.
        AutoSizeListViewColumns(Me.lvRegistrierung)
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Adds the name as a new item and the value as its first subitem, so SubItems(0) is the name
    ''' and SubItems(1) the value.
    ''' </summary>
    Public Sub PrintDetails(ByVal sName As String, ByVal sWert As String)
        With Me.lvProgramDetails
            With .Items.Add(sName)
                .SubItems.Add(sWert)
            End With
        End With
    End Sub

    ''' <summary>
    ''' Same two-column row shape as PrintDetails, used for the license list.
    ''' </summary>
    Public Sub PrintRegistrierung(ByVal sName As String, ByVal sWert As String)
        With Me.lvRegistrierung
            With .Items.Add(sName)
                .SubItems.Add(sWert)
            End With
        End With
    End Sub

    '-------------------------------------------------------------------------------------------------------------
    ' Registry copy key to clipboard
    '-------------------------------------------------------------------------------------------------------------
    Private Sub lvRegistrierung_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles lvRegistrierung.SelectedIndexChanged
        Try
            ' When no item has focus the access throws, the exception is dropped and the tooltip
            ' keeps its previous text.
            Me.ToolTip.SetToolTip(Me.lvRegistrierung, Me.lvRegistrierung.FocusedItem.SubItems(0).Text & ": " & Me.lvRegistrierung.FocusedItem.SubItems(1).Text)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub lvRegistrierung_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvRegistrierung.Click
        ' Copies only the value column; the confirmation appears only after a successful copy,
        ' since CopyTextToClipboard has already reported any failure.
        If CopyTextToClipboard(Me.lvRegistrierung.FocusedItem.SubItems(1).Text) Then
            MsgBox(String.Format(GlobalRes.msgTheValueWasCopiedInTheClipboard, Me.lvRegistrierung.FocusedItem.SubItems(1).Text))
        End If
    End Sub
    '-------------------------------------------------------------------------------------------------------------
    ' Dateidetails kopieren in die Zwischenablage
    '-------------------------------------------------------------------------------------------------------------
    Private Sub lvProgramDetails_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles lvProgramDetails.SelectedIndexChanged
        Try
            Me.ToolTip.SetToolTip(Me.lvProgramDetails, Me.lvProgramDetails.FocusedItem.SubItems(0).Text & ": " & Me.lvProgramDetails.FocusedItem.SubItems(1).Text)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub lvProgramDetails_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvProgramDetails.Click
        ' Same copy-and-confirm flow as the license list, applied to the program details.
        If CopyTextToClipboard(Me.lvProgramDetails.FocusedItem.SubItems(1).Text) Then
            MsgBox(String.Format(GlobalRes.msgTheValueWasCopiedInTheClipboard, Me.lvProgramDetails.FocusedItem.SubItems(1).Text))
        End If
    End Sub
    ''' <summary>False, after showing why, when the clipboard refuses the text.</summary>
    Private Function CopyTextToClipboard(ByVal sText As String) As Boolean
        ' Wraps the text in a DataObject in text format; only ExternalException is caught, so
        ' other exceptions reach the caller.
        Dim oDO As New DataObject
        Try
            oDO.SetData(DataFormats.Text, sText)
            ' A clipboard exception, for example while another process holds the clipboard, is
            ' shown here. Without the copy flag, the text is not kept once the program exits.
            Clipboard.SetDataObject(oDO)
            Return True
        Catch ex As System.Runtime.InteropServices.ExternalException
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            Return False
        End Try
    End Function

    '-------------------------------------------------------------------------------------------------------------
    ' Listview columns with datasets breiteste Eintrag es eigentliche Spaltenbreite anpassen
    '-------------------------------------------------------------------------------------------------------------
    Private Sub AutoSizeListViewColumns(oListView As ListView)
        Dim ixSpalte As Integer
        Dim ixzeile As Integer

        With oListView
            ' For each column, rows are scanned until one has text longer than the header; width
            ' -1 then makes the list view fit the longest item, and the inner loop stops. For
            ' example, header Name (4 characters) and a row Program folder (14 characters) trigger
            ' the fit; if every entry is shorter than its header, the designer width stays.
            For ixSpalte = 0 To .Columns.Count - 1
                For ixzeile = 0 To .Items.Count - 1
                    ' A row with fewer subitems than the column index throws here; the exception
                    ' is dropped and the next row is tried.
                    Try
                        If .Items(ixzeile).SubItems(ixSpalte).Text.Length > .Columns(ixSpalte).Text.Length Then
                            .Columns(ixSpalte).Width = -1
                            Exit For
                        End If
                    Catch ex As Exception
                    End Try
                Next
            Next
        End With

    End Sub
    Private Sub cmdSearchForUpdates_Click(sender As System.Object, e As System.EventArgs) Handles cmdSearchForUpdates.Click
        '-------------------------------------------------------------------------------------------------------------
        ' Auf neue Versionen in der Website, auf der TipTap angeboten wird, suchen
        '-------------------------------------------------------------------------------------------------------------
        Dim oHTTPBrowser As HTTPBrowser
        Dim sVersion As String
        Dim iCount As Integer
        Dim oPageVersion As Version = Nothing

        ' The wait cursor covers the download and the search, and it is reset at the end once the
        ' message boxes are done.
        Me.Cursor = Cursors.WaitCursor
        ' Forces TLS 1.2 for this and every later connection in the process, since
        ' ServicePointManager settings apply process-wide.
        System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12


        ' The pattern captures the text of a table cell with id version into the named group
        ' Version; ExplicitCapture keeps unnamed groups from capturing.
        oHTTPBrowser = New HTTPBrowser(cWebSite, {}, "<td id=""version"">(?<Version>.*)</td>", RegexOptions.IgnoreCase Or RegexOptions.Multiline Or RegexOptions.ExplicitCapture Or RegexOptions.Compiled)

        oHTTPBrowser.Browse()
        ' The error state is checked after the download and again after reading a match, so a
        ' failure in either step ends with its message.
        If oHTTPBrowser.HasAnError Then
            MsgBox(oHTTPBrowser.ErrorMessage, MsgBoxStyle.Exclamation)
        Else
            ' Auffinden aller Treffer der Suche
            oHTTPBrowser.Search()
            ' Every branch in the loop ends with Exit For, so only the first match decides the
            ' outcome.
            If oHTTPBrowser.MatchCount > 0 Then
                For iCount = 0 To oHTTPBrowser.MatchCount - 1
                    sVersion = oHTTPBrowser.Match(iCount, "Version", 0)

                    ' cHTTPBrowser-Fehler
                    If oHTTPBrowser.HasAnError Then
                        MsgBox(oHTTPBrowser.ErrorMessage, MsgBoxStyle.Exclamation)
                        Exit For

                    ElseIf Version.TryParse(sVersion, oPageVersion) AndAlso oPageVersion <= Assembly.GetExecutingAssembly.GetName.Version Then
                        MsgBox(GlobalRes.msgInstallationIsCurrentVersion, MsgBoxStyle.Information)
                        Exit For

                    Else
                        ' The offer shows the raw page text; Yes opens the same page through the
                        ' shell, and a failure to launch it is ignored.
                        If MsgBox(String.Format(GlobalRes.msgANewerVersionExists, sVersion) & vbCrLf & GlobalRes.msgOpenWebPageToDownloadNewerVersion, MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes Then

                            Try
                                Process.Start(cWebSite)

                            Catch ex As Exception
                            End Try
                        End If
                        Exit For
                    End If
                Next iCount
            Else
                ' No cell on the page matched the pattern, so no version could be compared.
                MsgBox(GlobalRes.msgNoNewerVersionFound, MsgBoxStyle.Information)
            End If
        End If

        Me.Cursor = Cursors.Default
    End Sub

End Class
