<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FUC_Panel
    Inherits CommunicationUtility.TaskPanelBase

    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents rbDPP3 As System.Windows.Forms.RadioButton
    Friend WithEvents rbDPP2 As System.Windows.Forms.RadioButton
    Friend WithEvents rbDPP1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents lblMaintTimer As System.Windows.Forms.Label
    Friend WithEvents btnReset As System.Windows.Forms.Button
    Friend WithEvents btnRead As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents gbTotalDPprecision As System.Windows.Forms.GroupBox
    Friend WithEvents rbTDP5 As System.Windows.Forms.RadioButton
    Friend WithEvents rbTDP4 As System.Windows.Forms.RadioButton
    Friend WithEvents rbTDP3 As System.Windows.Forms.RadioButton
    Friend WithEvents rbTDP2 As System.Windows.Forms.RadioButton
    Friend WithEvents rbTDP1 As System.Windows.Forms.RadioButton
    Friend WithEvents rbTDP0 As System.Windows.Forms.RadioButton

    Private Sub InitializeComponent()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.rbDPP3 = New System.Windows.Forms.RadioButton()
        Me.rbDPP2 = New System.Windows.Forms.RadioButton()
        Me.rbDPP1 = New System.Windows.Forms.RadioButton()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.btnReset = New System.Windows.Forms.Button()
        Me.btnRead = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblMaintTimer = New System.Windows.Forms.Label()
        Me.gbTotalDPprecision = New System.Windows.Forms.GroupBox()
        Me.rbTDP2 = New System.Windows.Forms.RadioButton()
        Me.rbTDP1 = New System.Windows.Forms.RadioButton()
        Me.rbTDP0 = New System.Windows.Forms.RadioButton()
        Me.rbTDP3 = New System.Windows.Forms.RadioButton()
        Me.rbTDP4 = New System.Windows.Forms.RadioButton()
        Me.rbTDP5 = New System.Windows.Forms.RadioButton()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox5.SuspendLayout()
        Me.gbTotalDPprecision.SuspendLayout()
        Me.SuspendLayout()
        '
        'DescriptionTextBox
        '
        Me.DescriptionTextBox.Multiline = True
        Me.DescriptionTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.DescriptionTextBox.Size = New System.Drawing.Size(361, 69)
        Me.DescriptionTextBox.Text = "Sets/Reads General Device Settings" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Note: Setting" & _
    " Back Light level above 60% may affect LCD LED Back Light long term endurance " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.gbTotalDPprecision)
        Me.GroupBox2.Controls.Add(Me.GroupBox5)
        Me.GroupBox2.Controls.Add(Me.NumericUpDown1)
        Me.GroupBox2.Controls.Add(Me.CheckBox1)
        Me.GroupBox2.Controls.Add(Me.GroupBox4)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.GroupBox3)
        Me.GroupBox2.Text = "General Settings"
        Me.GroupBox2.Controls.SetChildIndex(Me.GroupBox3, 0)
        Me.GroupBox2.Controls.SetChildIndex(Me.ExececuteMethodButton, 0)
        Me.GroupBox2.Controls.SetChildIndex(Me.Label12, 0)
        Me.GroupBox2.Controls.SetChildIndex(Me.ResetValuesButton, 0)
        Me.GroupBox2.Controls.SetChildIndex(Me.Label2, 0)
        Me.GroupBox2.Controls.SetChildIndex(Me.GroupBox4, 0)
        Me.GroupBox2.Controls.SetChildIndex(Me.CheckBox1, 0)
        Me.GroupBox2.Controls.SetChildIndex(Me.NumericUpDown1, 0)
        Me.GroupBox2.Controls.SetChildIndex(Me.GroupBox5, 0)
        Me.GroupBox2.Controls.SetChildIndex(Me.gbTotalDPprecision, 0)
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.RadioButton3)
        Me.GroupBox3.Controls.Add(Me.RadioButton2)
        Me.GroupBox3.Controls.Add(Me.RadioButton1)
        Me.GroupBox3.Location = New System.Drawing.Point(6, 19)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(125, 92)
        Me.GroupBox3.TabIndex = 4
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Flow Averaging [NRF]"
        '
        'RadioButton3
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Location = New System.Drawing.Point(13, 65)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(65, 17)
        Me.RadioButton3.TabIndex = 2
        Me.RadioButton3.TabStop = True
        Me.RadioButton3.Text = "1000 ms"
        Me.RadioButton3.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(13, 42)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(59, 17)
        Me.RadioButton2.TabIndex = 1
        Me.RadioButton2.TabStop = True
        Me.RadioButton2.Text = "200 ms"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Location = New System.Drawing.Point(13, 19)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(59, 17)
        Me.RadioButton1.TabIndex = 0
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "100 ms"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(8, 167)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(114, 13)
        Me.Label12.TabIndex = 2
        Me.Label12.Text = "LCD Back Light Level:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(188, 167)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(15, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "%"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.rbDPP3)
        Me.GroupBox4.Controls.Add(Me.rbDPP2)
        Me.GroupBox4.Controls.Add(Me.rbDPP1)
        Me.GroupBox4.Location = New System.Drawing.Point(140, 19)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(123, 92)
        Me.GroupBox4.TabIndex = 7
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Flow DP Precision"
        '
        'rbDPP3
        '
        Me.rbDPP3.AutoSize = True
        Me.rbDPP3.Location = New System.Drawing.Point(6, 65)
        Me.rbDPP3.Name = "rbDPP3"
        Me.rbDPP3.Size = New System.Drawing.Size(104, 17)
        Me.rbDPP3.TabIndex = 2
        Me.rbDPP3.TabStop = True
        Me.rbDPP3.Text = "High (<0.05%FS)"
        Me.rbDPP3.UseVisualStyleBackColor = True
        '
        'rbDPP2
        '
        Me.rbDPP2.AutoSize = True
        Me.rbDPP2.Location = New System.Drawing.Point(6, 42)
        Me.rbDPP2.Name = "rbDPP2"
        Me.rbDPP2.Size = New System.Drawing.Size(108, 17)
        Me.rbDPP2.TabIndex = 1
        Me.rbDPP2.TabStop = True
        Me.rbDPP2.Text = "Elevated (< 0.1%)"
        Me.rbDPP2.UseVisualStyleBackColor = True
        '
        'rbDPP1
        '
        Me.rbDPP1.AutoSize = True
        Me.rbDPP1.Location = New System.Drawing.Point(6, 19)
        Me.rbDPP1.Name = "rbDPP1"
        Me.rbDPP1.Size = New System.Drawing.Size(106, 17)
        Me.rbDPP1.TabIndex = 0
        Me.rbDPP1.TabStop = True
        Me.rbDPP1.Text = "Standard (<0.3%)"
        Me.rbDPP1.UseVisualStyleBackColor = True
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(11, 215)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(150, 17)
        Me.CheckBox1.TabIndex = 8
        Me.CheckBox1.Text = "LCD Diagnostic messages"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'NumericUpDown1
        '
        Me.NumericUpDown1.Location = New System.Drawing.Point(128, 165)
        Me.NumericUpDown1.Name = "NumericUpDown1"
        Me.NumericUpDown1.Size = New System.Drawing.Size(54, 20)
        Me.NumericUpDown1.TabIndex = 9
        Me.NumericUpDown1.Value = New Decimal(New Integer() {60, 0, 0, 0})
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.btnReset)
        Me.GroupBox5.Controls.Add(Me.btnRead)
        Me.GroupBox5.Controls.Add(Me.Label1)
        Me.GroupBox5.Controls.Add(Me.lblMaintTimer)
        Me.GroupBox5.Location = New System.Drawing.Point(240, 167)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(155, 82)
        Me.GroupBox5.TabIndex = 11
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Maintenance Timer"
        '
        'btnReset
        '
        Me.btnReset.Location = New System.Drawing.Point(85, 52)
        Me.btnReset.Name = "btnReset"
        Me.btnReset.Size = New System.Drawing.Size(61, 21)
        Me.btnReset.TabIndex = 14
        Me.btnReset.Text = "Reset"
        Me.btnReset.UseVisualStyleBackColor = True
        '
        'btnRead
        '
        Me.btnRead.Location = New System.Drawing.Point(6, 52)
        Me.btnRead.Name = "btnRead"
        Me.btnRead.Size = New System.Drawing.Size(61, 21)
        Me.btnRead.TabIndex = 13
        Me.btnRead.Text = "Read"
        Me.btnRead.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(114, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(35, 13)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "Hours"
        '
        'lblMaintTimer
        '
        Me.lblMaintTimer.BackColor = System.Drawing.Color.White
        Me.lblMaintTimer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblMaintTimer.Location = New System.Drawing.Point(18, 25)
        Me.lblMaintTimer.Name = "lblMaintTimer"
        Me.lblMaintTimer.Size = New System.Drawing.Size(90, 17)
        Me.lblMaintTimer.TabIndex = 11
        Me.lblMaintTimer.Text = "0.0"
        '
        'gbTotalDPprecision
        '
        Me.gbTotalDPprecision.Controls.Add(Me.rbTDP5)
        Me.gbTotalDPprecision.Controls.Add(Me.rbTDP4)
        Me.gbTotalDPprecision.Controls.Add(Me.rbTDP3)
        Me.gbTotalDPprecision.Controls.Add(Me.rbTDP2)
        Me.gbTotalDPprecision.Controls.Add(Me.rbTDP1)
        Me.gbTotalDPprecision.Controls.Add(Me.rbTDP0)
        Me.gbTotalDPprecision.Location = New System.Drawing.Point(270, 19)
        Me.gbTotalDPprecision.Name = "gbTotalDPprecision"
        Me.gbTotalDPprecision.Size = New System.Drawing.Size(125, 137)
        Me.gbTotalDPprecision.TabIndex = 12
        Me.gbTotalDPprecision.TabStop = False
        Me.gbTotalDPprecision.Text = "Total DP Precision"
        '
        'rbTDP2
        '
        Me.rbTDP2.AutoSize = True
        Me.rbTDP2.Location = New System.Drawing.Point(6, 57)
        Me.rbTDP2.Name = "rbTDP2"
        Me.rbTDP2.Size = New System.Drawing.Size(86, 17)
        Me.rbTDP2.TabIndex = 2
        Me.rbTDP2.TabStop = True
        Me.rbTDP2.Text = "Flow minus 2"
        Me.rbTDP2.UseVisualStyleBackColor = True
        '
        'rbTDP1
        '
        Me.rbTDP1.AutoSize = True
        Me.rbTDP1.Location = New System.Drawing.Point(6, 38)
        Me.rbTDP1.Name = "rbTDP1"
        Me.rbTDP1.Size = New System.Drawing.Size(86, 17)
        Me.rbTDP1.TabIndex = 1
        Me.rbTDP1.TabStop = True
        Me.rbTDP1.Text = "Flow minus 1"
        Me.rbTDP1.UseVisualStyleBackColor = True
        '
        'rbTDP0
        '
        Me.rbTDP0.AutoSize = True
        Me.rbTDP0.Location = New System.Drawing.Point(6, 19)
        Me.rbTDP0.Name = "rbTDP0"
        Me.rbTDP0.Size = New System.Drawing.Size(86, 17)
        Me.rbTDP0.TabIndex = 0
        Me.rbTDP0.TabStop = True
        Me.rbTDP0.Text = "Flow minus 0"
        Me.rbTDP0.UseVisualStyleBackColor = True
        '
        'rbTDP3
        '
        Me.rbTDP3.AutoSize = True
        Me.rbTDP3.Location = New System.Drawing.Point(6, 76)
        Me.rbTDP3.Name = "rbTDP3"
        Me.rbTDP3.Size = New System.Drawing.Size(86, 17)
        Me.rbTDP3.TabIndex = 3
        Me.rbTDP3.TabStop = True
        Me.rbTDP3.Text = "Flow minus 3"
        Me.rbTDP3.UseVisualStyleBackColor = True
        '
        'rbTDP4
        '
        Me.rbTDP4.AutoSize = True
        Me.rbTDP4.Location = New System.Drawing.Point(6, 95)
        Me.rbTDP4.Name = "rbTDP4"
        Me.rbTDP4.Size = New System.Drawing.Size(86, 17)
        Me.rbTDP4.TabIndex = 4
        Me.rbTDP4.TabStop = True
        Me.rbTDP4.Text = "Flow minus 4"
        Me.rbTDP4.UseVisualStyleBackColor = True
        '
        'rbTDP5
        '
        Me.rbTDP5.AutoSize = True
        Me.rbTDP5.Location = New System.Drawing.Point(6, 114)
        Me.rbTDP5.Name = "rbTDP5"
        Me.rbTDP5.Size = New System.Drawing.Size(86, 17)
        Me.rbTDP5.TabIndex = 5
        Me.rbTDP5.TabStop = True
        Me.rbTDP5.Text = "Flow minus 5"
        Me.rbTDP5.UseVisualStyleBackColor = True
        '
        'FUC_Panel
        '
        Me.Name = "FUC_Panel"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.gbTotalDPprecision.ResumeLayout(False)
        Me.gbTotalDPprecision.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
