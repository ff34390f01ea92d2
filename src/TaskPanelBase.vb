''' <summary>
''' Base of the settings panels: a description at the top, and GroupBox2, which holds the panel's
''' own controls with the Set Values and Reset Values buttons at its foot.
''' </summary>
Public Class TaskPanelBase
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents DescriptionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MethodNameLabel As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ExececuteMethodButton As System.Windows.Forms.Button
    Friend WithEvents ResetValuesButton As System.Windows.Forms.Button
    Private Rows As System.Windows.Forms.FlowLayoutPanel

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.DescriptionTextBox = New System.Windows.Forms.TextBox()
        Me.MethodNameLabel = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ExececuteMethodButton = New System.Windows.Forms.Button()
        Me.ResetValuesButton = New System.Windows.Forms.Button()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'DescriptionTextBox
        '
        Me.DescriptionTextBox.Location = New System.Drawing.Point(8, 8)
        Me.DescriptionTextBox.Multiline = True
        Me.DescriptionTextBox.Name = "DescriptionTextBox"
        Me.DescriptionTextBox.ReadOnly = True
        Me.DescriptionTextBox.Size = New System.Drawing.Size(361, 70)
        Me.DescriptionTextBox.TabIndex = 0
        '
        'MethodNameLabel
        '
        Me.MethodNameLabel.AutoSize = True
        Me.MethodNameLabel.Location = New System.Drawing.Point(8, 82)
        Me.MethodNameLabel.Name = "MethodNameLabel"
        Me.MethodNameLabel.TabIndex = 1
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.ExececuteMethodButton)
        Me.GroupBox2.Controls.Add(Me.ResetValuesButton)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 98)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(405, 292)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        '
        'ExececuteMethodButton
        '
        Me.ExececuteMethodButton.Location = New System.Drawing.Point(11, 258)
        Me.ExececuteMethodButton.Name = "ExececuteMethodButton"
        Me.ExececuteMethodButton.Size = New System.Drawing.Size(90, 23)
        Me.ExececuteMethodButton.TabIndex = 100
        Me.ExececuteMethodButton.Text = "Set Values"
        '
        'ResetValuesButton
        '
        Me.ResetValuesButton.Location = New System.Drawing.Point(111, 258)
        Me.ResetValuesButton.Name = "ResetValuesButton"
        Me.ResetValuesButton.Size = New System.Drawing.Size(90, 23)
        Me.ResetValuesButton.TabIndex = 101
        Me.ResetValuesButton.Text = "Reset Values"
        '
        'TaskPanelBase
        '
        Me.Controls.Add(Me.DescriptionTextBox)
        Me.Controls.Add(Me.MethodNameLabel)
        Me.Controls.Add(Me.GroupBox2)
        Me.Name = "TaskPanelBase"
        Me.Size = New System.Drawing.Size(421, 398)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    ''' <summary>
    ''' The read commands whose replies fill the panel, queued when it opens and again on Reset
    ''' Values. A panel that has them only shows what the device answers: it has no Set Values.
    ''' </summary>
    Protected Overridable Function ReadCommands() As String()
        Return {}
    End Function

    Private Sub TaskPanelBase_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If ReadCommands().Length > 0 Then ExececuteMethodButton.Visible = False
        QueueReadCommands()
    End Sub

    Private Sub ResetValuesButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ResetValuesButton.Click
        QueueReadCommands()
    End Sub

    Private Sub QueueReadCommands()
        For Each command As String In ReadCommands()
            SendComandToTxQueue(command)
        Next
    End Sub

    ''' <summary>
    ''' Adds a row to GroupBox2, above its buttons: a caption that says what the controls beside
    ''' it show. The rows stack down and scroll; radio buttons of one row form one group.
    ''' </summary>
    Protected Sub AddRow(ByVal caption As String, ByVal ParamArray controls() As Control)
        If Rows Is Nothing Then
            Rows = New FlowLayoutPanel With {.FlowDirection = FlowDirection.TopDown, .WrapContents = False, .AutoScroll = True, .Location = New Point(6, 16), .Size = New Size(393, 236)}
            GroupBox2.Controls.Add(Rows)
        End If
        Dim row As New FlowLayoutPanel With {.AutoSize = True, .WrapContents = False, .Margin = New Padding(0)}
        row.Controls.Add(New Label With {.Text = caption, .Width = 150, .TextAlign = ContentAlignment.MiddleLeft})
        For Each control As Control In controls
            ' A value label is as wide as what the device answered.
            If TypeOf control Is Label Then control.AutoSize = True
        Next
        row.Controls.AddRange(controls)
        Rows.Controls.Add(row)
    End Sub

End Class
