' A settings dialog that loads the patch manager's configuration into checkboxes, culture combo
' boxes and list views, lets the user switch each patch on or off, and writes the choices back on
' OK. Load reads from m_oACTPatcher.Configuration and has the culture patch, click bot, control
' patch and DB patch objects fill their own list views. OK copies the control states into the same
' Configuration object and saves it before closing. Each activation checkbox sets the Enabled
' state of its dependent controls, both at load and whenever it changes.
Imports Act.Framework
Imports Act.UI.Core

Namespace Patch
Public Class PatchConfigurationForm

    ''' <summary>
    ''' Patch manager supplied by the caller; every handler reads or writes through it, so it must
    ''' be set before the form loads.
    ''' </summary>
    Private m_oACTPatcher As PatchManager
    Public Sub New(ByVal ACTPatcher As PatchManager)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        m_oACTPatcher = ACTPatcher

    End Sub
     
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        ' These assignments only change the in-memory configuration; nothing reaches disk until
        ' Save at the end of this method.
        m_oACTPatcher.Configuration.CulturePatchIsActive = Me.cbActivateCulturePatch.Checked
        m_oACTPatcher.Configuration.ShowCultureInfos = Me.cbShowCultureInfos.Checked
        ' This follows the culture patch checkbox, which is also what enables both combo boxes.
        If Me.cbActivateCulturePatch.Checked Then
            ' Needs an item selected in each combo box. If none is selected, SelectedItem is
            ' Nothing and reading Culture throws. When the patch is off, the stored culture names
            ' are left unchanged.
            m_oACTPatcher.Configuration.CurrentCulture = CType(Me.cbxCurrentCulture.SelectedItem, DalraRel.SybeVel5.Plugin.Patch.ACTUI.CultureItem).Culture.Name
            m_oACTPatcher.Configuration.CurrentUICulture = CType(Me.cbxCurrentUICulture.SelectedItem, DalraRel.SybeVel5.Plugin.Patch.ACTUI.CultureItem).Culture.Name
        End If
        m_oACTPatcher.Configuration.ClickBotIsActive = Me.cbActivateClickBot.Checked
        m_oACTPatcher.Configuration.ControlPatchIsActive = Me.cbActivateControlPatch.Checked
        m_oACTPatcher.Configuration.DBPatchIsActive = Me.cbActivateDBPatch.Checked
        ' Save writes the whole Configuration object, so all the settings above are persisted
        ' together.
        m_oACTPatcher.Configuration.Save(Configuration.GetPath)

        ' Setting DialogResult lets a caller that used ShowDialog tell OK from Cancel.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub FormCulturePatch_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        
        txbCultureInfo.Text = m_oACTPatcher.CulturePatch.CurrentCultureInfo

        cbActivateCulturePatch.Checked = m_oACTPatcher.Configuration.CulturePatchIsActive
        ' Each call receives the stored culture name along with the combo box to fill.
        m_oACTPatcher.Configuration.FillComboboxWithCultures(cbxCurrentCulture, m_oACTPatcher.Configuration.CurrentCulture)
        m_oACTPatcher.Configuration.FillComboboxWithCultures(cbxCurrentUICulture, m_oACTPatcher.Configuration.CurrentUICulture)
        ' This repeats the CheckedChanged logic because assigning Checked raises that event only
        ' when the value actually changes.
        cbxCurrentCulture.Enabled = cbActivateCulturePatch.Checked
        cbxCurrentUICulture.Enabled = cbActivateCulturePatch.Checked
        lbCurrentCulture.Enabled = cbActivateCulturePatch.Checked
        lbCurrentUICulture.Enabled = cbActivateCulturePatch.Checked
        cbShowCultureInfos.Checked = m_oACTPatcher.Configuration.ShowCultureInfos
        ' The panel always starts hidden and is shown only by a right-click on Cancel.
        PanelExtraCultureInfos.Visible = False

        cbActivateClickBot.Checked = m_oACTPatcher.Configuration.ClickBotIsActive
        ' The list view is filled whether or not the click bot is active. The checkbox controls
        ' only whether the list can be used.
        m_oACTPatcher.ClickBot.ShowInListView(ListViewClickBot)
        ListViewClickBot.Enabled = cbActivateClickBot.Checked

        cbActivateControlPatch.Checked = m_oACTPatcher.Configuration.ControlPatchIsActive
        m_oACTPatcher.ControlPatch.ShowInListView(ListViewControlPatch)
        ListViewControlPatch.Enabled = cbActivateControlPatch.Checked

        cbActivateDBPatch.Checked = m_oACTPatcher.Configuration.DBPatchIsActive
        m_oACTPatcher.DBPatch.ShowInListView(ListViewDBPatch)
        ListViewDBPatch.Enabled = cbActivateDBPatch.Checked
         
    End Sub
     
    Private Sub cbActivateCulturePatch_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbActivateCulturePatch.CheckedChanged
        cbxCurrentCulture.Enabled = cbActivateCulturePatch.Checked
        cbxCurrentUICulture.Enabled = cbActivateCulturePatch.Checked
        lbCurrentCulture.Enabled = cbActivateCulturePatch.Checked
        lbCurrentUICulture.Enabled = cbActivateCulturePatch.Checked
    End Sub

    Private Sub cbActivateControlPatch_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbActivateControlPatch.CheckedChanged
        ListViewControlPatch.Enabled = cbActivateControlPatch.Checked
    End Sub

    Private Sub cbActivateClickBot_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbActivateClickBot.CheckedChanged
        ListViewClickBot.Enabled = cbActivateClickBot.Checked
    End Sub

    Private Sub cbActivateDBPatch_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbActivateDBPatch.CheckedChanged
        ListViewDBPatch.Enabled = cbActivateDBPatch.Checked
    End Sub

    Private Sub Cancel_Button_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Cancel_Button.MouseUp
        ' A right-click does not raise Button.Click, so this toggles the panel without closing the
        ' dialog.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            PanelExtraCultureInfos.Visible = Not PanelExtraCultureInfos.Visible
        End If
    End Sub
End Class
End Namespace
