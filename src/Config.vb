''' <summary>
''' Settings dialog that copies the saved settings into its controls on Load and writes them back
''' only when OK is clicked. Cancel closes the dialog without saving. The background mode is stored
''' as two flags, transparent and flashing, and solid is implied when both are false. The solid
''' colour is kept as the colour button's BackColor between Load, the colour picker and OK.
''' </summary>
Public Class Config

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' At most one flag becomes True here, so Config_Load can restore the same radio button.
        If rbTransparent.Checked Then
            My.Settings.TransparentBackground = True
            My.Settings.FlashingBackground = False
        ElseIf rbFlashing.Checked Then
            My.Settings.FlashingBackground = True
            My.Settings.TransparentBackground = False
        Else
            My.Settings.TransparentBackground = False
            My.Settings.FlashingBackground = False
            ' The stored colour changes only in solid mode, so picking another mode keeps the last
            ' saved colour.
            My.Settings.SolidBackground = cmdColor.BackColor
        End If
        ' The variable i is reused for both integer fields. Text that is not a number, or is zero
        ' or negative, leaves the earlier setting unchanged.
        Dim i As Integer
        If Integer.TryParse(txtFramerate.Text, i) Then
            If i > 0 Then
                My.Settings.MinFramerate = i
            End If
        End If

        If Integer.TryParse(txtMaxItems.Text, i) Then
            If i > 0 Then
                My.Settings.MaxItems = i
            End If
        End If
        Dim speed As Single
        If Single.TryParse(txtSpeed.Text, speed) Then
            If speed > 0 Then
                ' The value is capped before it is converted. For example, 2500 is stored as 1000.
                ' CInt rounds half to even, so 2.5 becomes 2, and 0.4 passes the check above but
                ' is stored as 0.
                My.Settings.Speed = CInt(Math.Min(speed, 1000))
            End If
        End If

        My.Settings.AltRender = chkAltRender.Checked
        My.Settings.ShowFramerate = chkShowFramerate.Checked
        My.Settings.Save()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' Nothing is saved. The next Load fills the controls again from My.Settings, so any edits
        ' are lost.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub cmdColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdColor.Click
        colordialog.Color = cmdColor.BackColor
        If colordialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            cmdColor.BackColor = colordialog.Color
        End If
        ' Solid mode is selected even when the colour dialog is cancelled.
        rbSolid.Checked = True
    End Sub

    Private Sub Config_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' If both flags were saved as True, transparent takes priority.
        If My.Settings.TransparentBackground Then
            rbTransparent.Checked = True
        ElseIf My.Settings.FlashingBackground Then
            rbFlashing.Checked = True
        Else
            rbSolid.Checked = True
        End If
        cmdColor.BackColor = My.Settings.SolidBackground
        chkShowFramerate.Checked = My.Settings.ShowFramerate
        txtFramerate.Text = My.Settings.MinFramerate.ToString
        txtMaxItems.Text = My.Settings.MaxItems.ToString
        txtSpeed.Text = My.Settings.Speed.ToString
        chkAltRender.Checked = My.Settings.AltRender
        ToolTip1.SetToolTip(chkAltRender, "Instead of multiple windows on multiple screens, a single large window is created to span all screen")
        ToolTip1.Active = True
    End Sub
End Class
