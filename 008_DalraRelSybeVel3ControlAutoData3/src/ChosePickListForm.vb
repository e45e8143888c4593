' Lets the user pick one entry from the Liste list box. On load it selects sPreselection if
' present, otherwise the first entry, and OK is enabled only while something is selected.
#Region "Imports..."

Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports Act.UI

#End Region

Public Class ChosePickListForm

    ''' <summary>
    ''' Read only in the Load handler, so a caller must set it before the form is shown.
    ''' </summary>
    Friend sPreselection As String = ""

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub frmChosePickList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Call ButtonEnableDisable()

        Liste.Focus()

        If Liste.Items.Count > 0 Then
            If sPreselection <> "" Then
                ' For example, with items "A" and "B", the preselection "B" selects index 1, while
                ' "C" falls back to index 0.
                If Liste.Items.IndexOf(sPreselection) >= 0 Then
                    Liste.SetSelected(Liste.Items.IndexOf(sPreselection), True)
                Else
                    Liste.SetSelected(0, True)
                End If
            Else
                Liste.SetSelected(0, True)
            End If
        End If

    End Sub

    Private Sub Liste_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Liste.SelectedIndexChanged
        Call ButtonEnableDisable()
    End Sub

    ''' <summary>
    ''' Runs on load and on each selection change, so OK can't confirm an empty selection.
    ''' </summary>
    Private Sub ButtonEnableDisable()
        If Liste.SelectedIndex >= 0 Then
            cmdOK.Enabled = True
        Else
            cmdOK.Enabled = False
        End If
    End Sub

    Private Sub Liste_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Liste.DoubleClick
        If Liste.SelectedIndex >= 0 Then
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub

End Class
