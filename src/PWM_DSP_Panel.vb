''' <summary>
''' Settings panel for the pulse-width signal processing. The Settings menu opens it; the reply parsers write its
''' controls only while panelInstance is set.
''' </summary>
Public Class PWM_DSP_Panel
    Inherits TaskPanelBase

    ''' <summary>
    ''' Holds the one instance that GetInstance creates on its first call. Nothing here clears it,
    ''' so it stays set once the pulse-width menu item has run.
    ''' </summary>
    Public Shared panelInstance As PWM_DSP_Panel

    Public Shared Function GetInstance() As PWM_DSP_Panel
        If panelInstance Is Nothing Then
            panelInstance = New PWM_DSP_Panel()
        End If
        Return panelInstance
    End Function

    Friend WithEvents ComboBox1 As New System.Windows.Forms.ComboBox
    Friend WithEvents numFlowDamp As New System.Windows.Forms.NumericUpDown
    Friend WithEvents numNRF_SN As New System.Windows.Forms.NumericUpDown
    Friend WithEvents numNRF_TL As New System.Windows.Forms.NumericUpDown
    Friend WithEvents RadioButton1 As New System.Windows.Forms.RadioButton
    Friend WithEvents txtNRF_EL As New System.Windows.Forms.TextBox

    Public Sub New()
        DescriptionTextBox.Text = "Reads the pulse-width signal processing settings: frequency source, noise filter, flow damping and linearizer."
        GroupBox2.Text = "Pulse-Width Signal Processing"
        ComboBox1.Items.AddRange({"N", "F", "A"})
        ' With Minimum at 0, the values accepted are 0 to 32 here, 0 to 199 and 0 to 500 below.
        ' Assigning a Value outside its range throws ArgumentOutOfRangeException.
        numNRF_SN.Maximum = 32
        numNRF_TL.Maximum = 199
        numFlowDamp.Maximum = 500
        RadioButton1.Text = "Enabled"
        AddRow("Frequency source:", ComboBox1)
        AddRow("Filter samples:", numNRF_SN)
        AddRow("Filter time limit:", numNRF_TL)
        AddRow("Filter error limit:", txtNRF_EL)
        AddRow("Flow damping:", numFlowDamp)
        ' This button is alone in its row container, so it forms a group of its own.
        AddRow("Flow linearizer:", RadioButton1)
    End Sub

    Protected Overrides Function ReadCommands() As String()
        ' These are queued in this order when the panel loads and again on Reset Values. Because
        ' the list is not empty, Set Values stays hidden.
        Return {"sc,m", "sc,f", "sc,d", "sc,l"}
    End Function

End Class
