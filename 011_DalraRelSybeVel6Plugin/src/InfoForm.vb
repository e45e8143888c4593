''' <summary>
''' The Info dialog (Help menu): product, version, host and the licence state. The register button
''' closes the dialog with Retry; the manager then starts the registration and opens it again.
''' </summary>
Public Class InfoForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The Retry result of cmdReg is how the caller learns that the user asked to register.
    ''' </summary>
    Friend WithEvents cmdReg As New Button
    Friend WithEvents cmdOK As New Button
    Friend lvInfo As New ListView
    Friend lvRegistrierung As New ListView

    Private ReadOnly m_oActApp As Act.UI.ActApplication
    Private ReadOnly m_oSybeVel As SybeVelManager

    Public Sub New(ByVal ACTApp As Act.UI.ActApplication, ByVal SybeVel As SybeVelManager)
        ' Both fields must be set before InitializeComponent runs, because the title label reads
        ' m_oSybeVel.Registration.
        m_oActApp = ACTApp
        m_oSybeVel = SybeVel
        InitializeComponent()
        FillInfo()
    End Sub

    Private Sub InitializeComponent()
        Dim oAssembly As Reflection.Assembly = GetType(InfoForm).Assembly
        Text = ResSybeVel.txtSybeVelInfos
        Icon = ResSybeVel.IconSybeVel
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(480, 400)

        Dim lblTitle As New Label With {.Location = New Point(56, 12), .Size = New Size(410, 36), .Font = New Font(Font, FontStyle.Bold),
                                        .Text = MSGlobal.GetProductDisplayName(m_oSybeVel.Registration) & vbNewLine & ResSybeVel.txtVersion & " " & oAssembly.GetName().Version.ToString()}
        Dim picLogo As New PictureBox With {.Location = New Point(12, 12), .Size = New Size(32, 32), .Image = ResSybeVel.Logo32_SybeVel}
        For Each lv As ListView In New ListView() {lvInfo, lvRegistrierung}
            lv.View = View.Details
            lv.HeaderStyle = ColumnHeaderStyle.None
            lv.FullRowSelect = True
            lv.GridLines = True
            lv.Columns.Add(String.Empty, 150)
            lv.Columns.Add(String.Empty, 300)
        Next
        lvInfo.Location = New Point(12, 56)
        lvInfo.Size = New Size(456, 150)
        Dim lblReg As New Label With {.Location = New Point(12, 214), .Size = New Size(456, 18), .Text = ResSybeVel.txtLicenseType}
        lvRegistrierung.Location = New Point(12, 234)
        lvRegistrierung.Size = New Size(456, 120)
        cmdReg.Text = "Registrieren..."
        cmdReg.DialogResult = DialogResult.Retry
        cmdReg.SetBounds(12, 364, 120, 26)
        cmdOK.Text = ResSybeVel.txtOK
        cmdOK.DialogResult = DialogResult.OK
        cmdOK.SetBounds(368, 364, 100, 26)
        Controls.AddRange(New Control() {picLogo, lblTitle, lvInfo, lblReg, lvRegistrierung, cmdReg, cmdOK})
        AcceptButton = cmdOK
        CancelButton = cmdOK
    End Sub

    ''' <summary>
    ''' Program path, host version and culture.
    ''' </summary>
    Private Sub FillInfo()
        AddLine(lvInfo, ResSybeVel.txtProgramPath, GetType(InfoForm).Assembly.Location)
        ' Without a host application, the list shows only the program path line.
        If m_oActApp Is Nothing Then Return
        AddLine(lvInfo, ResSybeVel.txtACTApplicationVersion, ActGlobal.getACTVersion(m_oActApp))
        AddLine(lvInfo, ResSybeVel.txtACTApplicationCulture, Threading.Thread.CurrentThread.CurrentUICulture.Name)
    End Sub

    ''' <summary>
    ''' Adds one line of the licence state.
    ''' </summary>
    Public Sub PrintRegistrierung(ByVal sLabel As String, ByVal sText As String)
        ' Each call appends a row below the ones already added, so rows appear in call order.
        AddLine(lvRegistrierung, sLabel, sText)
    End Sub

    ''' <summary>
    ''' The label goes into the first column (150 wide) and the text into the second column (300
    ''' wide).
    ''' </summary>
    Private Shared Sub AddLine(ByVal lv As ListView, ByVal sLabel As String, ByVal sText As String)
        Dim oItem As New ListViewItem(sLabel)
        oItem.SubItems.Add(sText)
        lv.Items.Add(oItem)
    End Sub

End Class
