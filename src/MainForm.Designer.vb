<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.SettingsMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.GeneralSettingsMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PressureAlarmMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AutoEventResponseMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CalibrationMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeviceInformationMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FFTSignalProcessingMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GasDataMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GasTableMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LCDMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NaturalGasMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionalOutputsMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OtherGasMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PulseOutputMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PWMSignalProcessingMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SystemEventLogMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SystemEventMaskMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TemperatureAlarmMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Totalizer1MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UnitsMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.PortLabel = New System.Windows.Forms.ToolStripLabel()
        Me.cmbPorts = New System.Windows.Forms.ToolStripComboBox()
        Me.AddressLabel = New System.Windows.Forms.ToolStripLabel()
        Me.txtAddress = New System.Windows.Forms.ToolStripTextBox()
        Me.btnRS232 = New System.Windows.Forms.ToolStripButton()
        Me.txtCommand = New System.Windows.Forms.TextBox()
        Me.btnSend = New System.Windows.Forms.Button()
        Me.lblPortSettings = New System.Windows.Forms.ToolStripLabel()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.StatusStrip2 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel6 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel10 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel11 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel12 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel13 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel14 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel15 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatus_TQ = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ProgressBar1 = New System.Windows.Forms.ToolStripProgressBar()
        Me.TaskPanel = New System.Windows.Forms.Panel()
        Me.CommandPanel = New System.Windows.Forms.Panel()
        Me.txtMonitor = New System.Windows.Forms.RichTextBox()
        Me.tmrTxQueue = New System.Windows.Forms.Timer(Me.components)
        Me.MenuStrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.StatusStrip2.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SettingsMenu})
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.TabIndex = 0
        '
        'SettingsMenu
        '
        Me.SettingsMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GeneralSettingsMenuItem, Me.PressureAlarmMenuItem, Me.AutoEventResponseMenuItem, Me.CalibrationMenuItem, Me.DeviceInformationMenuItem, Me.FFTSignalProcessingMenuItem, Me.GasDataMenuItem, Me.GasTableMenuItem, Me.LCDMenuItem, Me.NaturalGasMenuItem, Me.OptionalOutputsMenuItem, Me.OtherGasMenuItem, Me.PulseOutputMenuItem, Me.PWMSignalProcessingMenuItem, Me.SystemEventLogMenuItem, Me.SystemEventMaskMenuItem, Me.TemperatureAlarmMenuItem, Me.Totalizer1MenuItem, Me.UnitsMenuItem})
        Me.SettingsMenu.Name = "SettingsMenu"
        Me.SettingsMenu.Text = "Settings"
        '
        'GeneralSettingsMenuItem
        '
        Me.GeneralSettingsMenuItem.Name = "GeneralSettingsMenuItem"
        Me.GeneralSettingsMenuItem.Text = "General Settings"
        '
        'PressureAlarmMenuItem
        '
        Me.PressureAlarmMenuItem.Name = "PressureAlarmMenuItem"
        Me.PressureAlarmMenuItem.Text = "Pressure Alarm"
        '
        'AutoEventResponseMenuItem
        '
        Me.AutoEventResponseMenuItem.Name = "AutoEventResponseMenuItem"
        Me.AutoEventResponseMenuItem.Text = "Auto Event Response"
        '
        'CalibrationMenuItem
        '
        Me.CalibrationMenuItem.Name = "CalibrationMenuItem"
        Me.CalibrationMenuItem.Text = "Calibration"
        '
        'DeviceInformationMenuItem
        '
        Me.DeviceInformationMenuItem.Name = "DeviceInformationMenuItem"
        Me.DeviceInformationMenuItem.Text = "Device Information"
        '
        'FFTSignalProcessingMenuItem
        '
        Me.FFTSignalProcessingMenuItem.Name = "FFTSignalProcessingMenuItem"
        Me.FFTSignalProcessingMenuItem.Text = "FFT Signal Processing"
        '
        'GasDataMenuItem
        '
        Me.GasDataMenuItem.Name = "GasDataMenuItem"
        Me.GasDataMenuItem.Text = "Gas Data"
        '
        'GasTableMenuItem
        '
        Me.GasTableMenuItem.Name = "GasTableMenuItem"
        Me.GasTableMenuItem.Text = "Gas Table"
        '
        'LCDMenuItem
        '
        Me.LCDMenuItem.Name = "LCDMenuItem"
        Me.LCDMenuItem.Text = "LCD"
        '
        'NaturalGasMenuItem
        '
        Me.NaturalGasMenuItem.Name = "NaturalGasMenuItem"
        Me.NaturalGasMenuItem.Text = "Natural Gas"
        '
        'OptionalOutputsMenuItem
        '
        Me.OptionalOutputsMenuItem.Name = "OptionalOutputsMenuItem"
        Me.OptionalOutputsMenuItem.Text = "Optional Outputs"
        '
        'OtherGasMenuItem
        '
        Me.OtherGasMenuItem.Name = "OtherGasMenuItem"
        Me.OtherGasMenuItem.Text = "Other Gas"
        '
        'PulseOutputMenuItem
        '
        Me.PulseOutputMenuItem.Name = "PulseOutputMenuItem"
        Me.PulseOutputMenuItem.Text = "Pulse Output"
        '
        'PWMSignalProcessingMenuItem
        '
        Me.PWMSignalProcessingMenuItem.Name = "PWMSignalProcessingMenuItem"
        Me.PWMSignalProcessingMenuItem.Text = "Pulse-Width Signal Processing"
        '
        'SystemEventLogMenuItem
        '
        Me.SystemEventLogMenuItem.Name = "SystemEventLogMenuItem"
        Me.SystemEventLogMenuItem.Text = "System Event Log"
        '
        'SystemEventMaskMenuItem
        '
        Me.SystemEventMaskMenuItem.Name = "SystemEventMaskMenuItem"
        Me.SystemEventMaskMenuItem.Text = "System Event Mask"
        '
        'TemperatureAlarmMenuItem
        '
        Me.TemperatureAlarmMenuItem.Name = "TemperatureAlarmMenuItem"
        Me.TemperatureAlarmMenuItem.Text = "Temperature Alarm"
        '
        'Totalizer1MenuItem
        '
        Me.Totalizer1MenuItem.Name = "Totalizer1MenuItem"
        Me.Totalizer1MenuItem.Text = "Totalizer 1"
        '
        'UnitsMenuItem
        '
        Me.UnitsMenuItem.Name = "UnitsMenuItem"
        Me.UnitsMenuItem.Text = "Units and K-Factor"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PortLabel, Me.cmbPorts, Me.AddressLabel, Me.txtAddress, Me.btnRS232, Me.lblPortSettings})
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.TabIndex = 1
        '
        'PortLabel
        '
        Me.PortLabel.Name = "PortLabel"
        Me.PortLabel.Text = "Port:"
        '
        'cmbPorts
        '
        Me.cmbPorts.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPorts.Name = "cmbPorts"
        Me.cmbPorts.Size = New System.Drawing.Size(130, 25)
        '
        'AddressLabel
        '
        Me.AddressLabel.Name = "AddressLabel"
        Me.AddressLabel.Text = "Address:"
        '
        'txtAddress
        '
        Me.txtAddress.AutoSize = False
        Me.txtAddress.MaxLength = 2
        Me.txtAddress.Name = "txtAddress"
        Me.txtAddress.Size = New System.Drawing.Size(30, 25)
        Me.txtAddress.Text = "01"
        '
        'btnRS232
        '
        Me.btnRS232.CheckOnClick = True
        Me.btnRS232.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnRS232.Name = "btnRS232"
        Me.btnRS232.Text = "RS232"
        '
        'lblPortSettings
        '
        Me.lblPortSettings.Name = "lblPortSettings"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.ToolStripStatus_TQ, Me.ProgressBar1})
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.ShowItemToolTips = True
        Me.StatusStrip1.TabIndex = 4
        '
        'StatusStrip2
        '
        Me.StatusStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel6, Me.ToolStripStatusLabel10, Me.ToolStripStatusLabel11, Me.ToolStripStatusLabel12, Me.ToolStripStatusLabel13, Me.ToolStripStatusLabel14, Me.ToolStripStatusLabel15})
        Me.StatusStrip2.Name = "StatusStrip2"
        Me.StatusStrip2.SizingGrip = False
        Me.StatusStrip2.TabIndex = 6
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Spring = True
        Me.ToolStripStatusLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripStatus_TQ
        '
        Me.ToolStripStatus_TQ.Name = "ToolStripStatus_TQ"
        Me.ToolStripStatus_TQ.Text = "TQ"
        Me.ToolStripStatus_TQ.ToolTipText = "Yellow while a command is being sent"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Visible = False
        '
        'TaskPanel
        '
        Me.TaskPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me.TaskPanel.Name = "TaskPanel"
        Me.TaskPanel.Size = New System.Drawing.Size(425, 400)
        Me.TaskPanel.TabIndex = 2
        '
        'CommandPanel
        '
        Me.CommandPanel.Controls.Add(Me.txtCommand)
        Me.CommandPanel.Controls.Add(Me.btnSend)
        Me.CommandPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.CommandPanel.Name = "CommandPanel"
        Me.CommandPanel.Size = New System.Drawing.Size(240, 24)
        Me.CommandPanel.TabIndex = 5
        '
        'txtCommand
        '
        Me.txtCommand.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtCommand.Name = "txtCommand"
        Me.txtCommand.TabIndex = 0
        '
        'btnSend
        '
        Me.btnSend.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnSend.Name = "btnSend"
        Me.btnSend.Size = New System.Drawing.Size(60, 24)
        Me.btnSend.TabIndex = 1
        Me.btnSend.Text = "Send"
        '
        'txtMonitor
        '
        Me.txtMonitor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtMonitor.Name = "txtMonitor"
        Me.txtMonitor.ReadOnly = True
        Me.txtMonitor.TabIndex = 3
        '
        'tmrTxQueue
        '
        Me.tmrTxQueue.Interval = 200
        '
        'MainForm
        '
        Me.ClientSize = New System.Drawing.Size(664, 540)
        Me.Controls.Add(Me.txtMonitor)
        Me.Controls.Add(Me.CommandPanel)
        Me.Controls.Add(Me.TaskPanel)
        Me.Controls.Add(Me.StatusStrip2)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.AcceptButton = Me.btnSend
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "MainForm"
        Me.Text = "Communication Utility"
        Me.Width = 680
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.StatusStrip2.ResumeLayout(False)
        Me.StatusStrip2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents SettingsMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GeneralSettingsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PressureAlarmMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AutoEventResponseMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CalibrationMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeviceInformationMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FFTSignalProcessingMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GasDataMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GasTableMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LCDMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NaturalGasMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptionalOutputsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OtherGasMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PulseOutputMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PWMSignalProcessingMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SystemEventLogMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SystemEventMaskMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TemperatureAlarmMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Totalizer1MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UnitsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents PortLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents cmbPorts As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents AddressLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents txtAddress As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents btnRS232 As System.Windows.Forms.ToolStripButton
    Friend WithEvents txtCommand As System.Windows.Forms.TextBox
    Friend WithEvents btnSend As System.Windows.Forms.Button
    Friend WithEvents lblPortSettings As System.Windows.Forms.ToolStripLabel
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents StatusStrip2 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel6 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel10 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel11 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel12 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel13 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel14 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel15 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatus_TQ As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents TaskPanel As System.Windows.Forms.Panel
    Friend WithEvents CommandPanel As System.Windows.Forms.Panel
    Friend WithEvents txtMonitor As System.Windows.Forms.RichTextBox
    Friend WithEvents tmrTxQueue As System.Windows.Forms.Timer
End Class
