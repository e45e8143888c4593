' Shows at most one of eight command buttons, cmd1 to cmd8, chosen by whichever option is checked,
' and hides all eight when optCenterParent is checked. Clicking Panel1 to Panel8 checks the
' matching option, which raises that option's CheckedChanged handler, so panel clicks and option
' clicks take the same path to the buttons. Each handler acts only when its own option becomes
' checked, and it sets all eight Visible flags, so the result depends only on the option just
' checked.
Partial Public Class PositionModeForm

    Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        'Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub

    ''' <summary>
    ''' Center-parent mode shows none of the positional buttons, so all eight are hidden.
    ''' </summary>
    Private Sub optCenterParent_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles optCenterParent.CheckedChanged
        ' CheckedChanged also fires when an option is unchecked, and the guard ignores that case.
        ' The handler of the newly checked option then sets the final visibility.
        If optCenterParent.Checked Then
            cmd1.Visible = False
            cmd2.Visible = False
            cmd3.Visible = False
            cmd4.Visible = False
            cmd5.Visible = False
            cmd6.Visible = False
            cmd7.Visible = False
            cmd8.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Like opt2 to opt8 below, this handler writes every Visible flag, not only the one that
    ''' changes. No step needs to know which option was selected before.
    ''' </summary>
    Private Sub opt1_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles opt1.CheckedChanged
        If opt1.Checked Then
            ' Example: going from opt3 to opt1, this handler shows cmd1 and hides cmd3 among the
            ' others. The opt3 handler, fired for the uncheck, changes nothing.
            cmd1.Visible = True
            cmd2.Visible = False
            cmd3.Visible = False
            cmd4.Visible = False
            cmd5.Visible = False
            cmd6.Visible = False
            cmd7.Visible = False
            cmd8.Visible = False
        End If
    End Sub

    Private Sub opt2_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles opt2.CheckedChanged
        If opt2.Checked Then
            cmd1.Visible = False
            cmd2.Visible = True
            cmd3.Visible = False
            cmd4.Visible = False
            cmd5.Visible = False
            cmd6.Visible = False
            cmd7.Visible = False
            cmd8.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' To add a ninth position, every handler here must also hide the new button, or it could stay
    ''' visible alongside another.
    ''' </summary>
    Private Sub opt3_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles opt3.CheckedChanged
        If opt3.Checked Then
            cmd1.Visible = False
            cmd2.Visible = False
            cmd3.Visible = True
            cmd4.Visible = False
            cmd5.Visible = False
            cmd6.Visible = False
            cmd7.Visible = False
            cmd8.Visible = False
        End If
    End Sub
    Private Sub opt4_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles opt4.CheckedChanged
        If opt4.Checked Then
            cmd1.Visible = False
            cmd2.Visible = False
            cmd3.Visible = False
            cmd4.Visible = True
            cmd5.Visible = False
            cmd6.Visible = False
            cmd7.Visible = False
            cmd8.Visible = False
        End If
    End Sub
    Private Sub opt5_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles opt5.CheckedChanged
        If opt5.Checked Then
            cmd1.Visible = False
            cmd2.Visible = False
            cmd3.Visible = False
            cmd4.Visible = False
            cmd5.Visible = True
            cmd6.Visible = False
            cmd7.Visible = False
            cmd8.Visible = False
        End If
    End Sub
    Private Sub opt6_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles opt6.CheckedChanged
        If opt6.Checked Then
            cmd1.Visible = False
            cmd2.Visible = False
            cmd3.Visible = False
            cmd4.Visible = False
            cmd5.Visible = False
            cmd6.Visible = True
            cmd7.Visible = False
            cmd8.Visible = False
        End If
    End Sub
    Private Sub opt7_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles opt7.CheckedChanged
        If opt7.Checked Then
            cmd1.Visible = False
            cmd2.Visible = False
            cmd3.Visible = False
            cmd4.Visible = False
            cmd5.Visible = False
            cmd6.Visible = False
            cmd7.Visible = True
            cmd8.Visible = False
        End If
    End Sub
    Private Sub opt8_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles opt8.CheckedChanged
        If opt8.Checked Then
            cmd1.Visible = False
            cmd2.Visible = False
            cmd3.Visible = False
            cmd4.Visible = False
            cmd5.Visible = False
            cmd6.Visible = False
            cmd7.Visible = False
            cmd8.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Panels act as larger click targets for the options. Setting Checked raises CheckedChanged
    ''' only when the value actually changes, so clicking the panel of the already checked option
    ''' leaves the buttons as they are.
    ''' </summary>
    Private Sub Panel1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Panel1.Click
        opt1.Checked = True
    End Sub
    Private Sub Panel2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Panel2.Click
        opt2.Checked = True
    End Sub
    Private Sub Panel3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Panel3.Click
        opt3.Checked = True
    End Sub
    Private Sub Panel4_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Panel4.Click
        opt4.Checked = True
    End Sub
    Private Sub Panel5_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Panel5.Click
        opt5.Checked = True
    End Sub
    Private Sub Panel6_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Panel6.Click
        opt6.Checked = True
    End Sub
    Private Sub Panel7_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Panel7.Click
        opt7.Checked = True
    End Sub
    ''' <summary>
    ''' Same pattern as the other panels: Panel8 checks opt8, whose handler leaves only cmd8
    ''' visible.
    ''' </summary>
    Private Sub Panel8_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Panel8.Click
        opt8.Checked = True
    End Sub


End Class
