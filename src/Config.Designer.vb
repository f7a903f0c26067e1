<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Config
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cmdColor = New System.Windows.Forms.Button()
        Me.rbSolid = New System.Windows.Forms.RadioButton()
        Me.rbFlashing = New System.Windows.Forms.RadioButton()
        Me.rbTransparent = New System.Windows.Forms.RadioButton()
        Me.colordialog = New System.Windows.Forms.ColorDialog()
        Me.txtFramerate = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkShowFramerate = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtMaxItems = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtSpeed = New System.Windows.Forms.TextBox()
        Me.chkAltRender = New System.Windows.Forms.CheckBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(72, 157)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmdColor)
        Me.GroupBox1.Controls.Add(Me.rbSolid)
        Me.GroupBox1.Controls.Add(Me.rbFlashing)
        Me.GroupBox1.Controls.Add(Me.rbTransparent)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(111, 94)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Background"
        '
        'cmdColor
        '
        Me.cmdColor.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdColor.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdColor.Location = New System.Drawing.Point(60, 65)
        Me.cmdColor.Name = "cmdColor"
        Me.cmdColor.Size = New System.Drawing.Size(36, 17)
        Me.cmdColor.TabIndex = 3
        Me.cmdColor.UseVisualStyleBackColor = False
        '
        'rbSolid
        '
        Me.rbSolid.AutoSize = True
        Me.rbSolid.Location = New System.Drawing.Point(6, 65)
        Me.rbSolid.Name = "rbSolid"
        Me.rbSolid.Size = New System.Drawing.Size(48, 17)
        Me.rbSolid.TabIndex = 2
        Me.rbSolid.TabStop = True
        Me.rbSolid.Text = "Solid"
        Me.rbSolid.UseVisualStyleBackColor = True
        '
        'rbFlashing
        '
        Me.rbFlashing.AutoSize = True
        Me.rbFlashing.Location = New System.Drawing.Point(6, 42)
        Me.rbFlashing.Name = "rbFlashing"
        Me.rbFlashing.Size = New System.Drawing.Size(64, 17)
        Me.rbFlashing.TabIndex = 1
        Me.rbFlashing.TabStop = True
        Me.rbFlashing.Text = "Flashing"
        Me.rbFlashing.UseVisualStyleBackColor = True
        '
        'rbTransparent
        '
        Me.rbTransparent.AutoSize = True
        Me.rbTransparent.Location = New System.Drawing.Point(6, 19)
        Me.rbTransparent.Name = "rbTransparent"
        Me.rbTransparent.Size = New System.Drawing.Size(82, 17)
        Me.rbTransparent.TabIndex = 0
        Me.rbTransparent.TabStop = True
        Me.rbTransparent.Text = "Transparent"
        Me.rbTransparent.UseVisualStyleBackColor = True
        '
        'txtFramerate
        '
        Me.txtFramerate.Location = New System.Drawing.Point(132, 31)
        Me.txtFramerate.Name = "txtFramerate"
        Me.txtFramerate.Size = New System.Drawing.Size(51, 20)
        Me.txtFramerate.TabIndex = 6
        Me.txtFramerate.Text = "25"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(129, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(74, 13)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Min Framerate"
        '
        'chkShowFramerate
        '
        Me.chkShowFramerate.AutoSize = True
        Me.chkShowFramerate.Location = New System.Drawing.Point(18, 113)
        Me.chkShowFramerate.Name = "chkShowFramerate"
        Me.chkShowFramerate.Size = New System.Drawing.Size(73, 17)
        Me.chkShowFramerate.TabIndex = 8
        Me.chkShowFramerate.Text = "Show info"
        Me.chkShowFramerate.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(129, 55)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(54, 13)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Max items"
        '
        'txtMaxItems
        '
        Me.txtMaxItems.Location = New System.Drawing.Point(132, 74)
        Me.txtMaxItems.Name = "txtMaxItems"
        Me.txtMaxItems.Size = New System.Drawing.Size(51, 20)
        Me.txtMaxItems.TabIndex = 9
        Me.txtMaxItems.Text = "600"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(129, 97)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(38, 13)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "Speed"
        '
        'txtSpeed
        '
        Me.txtSpeed.Location = New System.Drawing.Point(132, 113)
        Me.txtSpeed.Name = "txtSpeed"
        Me.txtSpeed.Size = New System.Drawing.Size(51, 20)
        Me.txtSpeed.TabIndex = 13
        Me.txtSpeed.Text = "1"
        '
        'chkAltRender
        '
        Me.chkAltRender.AutoSize = True
        Me.chkAltRender.Location = New System.Drawing.Point(18, 134)
        Me.chkAltRender.Name = "chkAltRender"
        Me.chkAltRender.Size = New System.Drawing.Size(153, 17)
        Me.chkAltRender.TabIndex = 14
        Me.chkAltRender.Text = "Alternative window method"
        Me.chkAltRender.UseVisualStyleBackColor = True
        '
        'Config
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(230, 198)
        Me.Controls.Add(Me.chkAltRender)
        Me.Controls.Add(Me.txtSpeed)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtMaxItems)
        Me.Controls.Add(Me.chkShowFramerate)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtFramerate)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Config"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Config"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdColor As System.Windows.Forms.Button
    Friend WithEvents rbSolid As System.Windows.Forms.RadioButton
    Friend WithEvents rbFlashing As System.Windows.Forms.RadioButton
    Friend WithEvents rbTransparent As System.Windows.Forms.RadioButton
    Friend WithEvents colordialog As System.Windows.Forms.ColorDialog
    Friend WithEvents txtFramerate As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkShowFramerate As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtMaxItems As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtSpeed As System.Windows.Forms.TextBox
    Friend WithEvents chkAltRender As System.Windows.Forms.CheckBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

End Class
