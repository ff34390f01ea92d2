''' <summary>
''' Settings panel for the FFT signal processing. The Settings menu opens it; the reply parsers write its
''' controls only while panelInstance is set.
''' </summary>
Public Class FFT_DSP_Panel
    Inherits TaskPanelBase

    ''' <summary>
    ''' Set on the first GetInstance call and then returned unchanged, so every caller works with
    ''' the same controls.
    ''' </summary>
    Public Shared panelInstance As FFT_DSP_Panel

    Public Shared Function GetInstance() As FFT_DSP_Panel
        If panelInstance Is Nothing Then
            panelInstance = New FFT_DSP_Panel()
        End If
        Return panelInstance
    End Function

    Friend WithEvents ComboBox1 As New System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox2 As New System.Windows.Forms.ComboBox
    Friend WithEvents lblSR As New System.Windows.Forms.Label
    Friend WithEvents numFFT_MNT As New System.Windows.Forms.NumericUpDown
    Friend WithEvents numFFT_TL As New System.Windows.Forms.NumericUpDown
    Friend WithEvents numFFTtrigLevel As New System.Windows.Forms.NumericUpDown
    Friend WithEvents RadioButton1 As New System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton4 As New System.Windows.Forms.RadioButton

    Public Sub New()
        DescriptionTextBox.Text = "Reads the FFT signal processing settings: sample rate, attenuation, levels, FFT mode and damping mode."
        GroupBox2.Text = "FFT Signal Processing"
        ' Six sample-rate choices at indexes 0 to 5, each shown as its own digit.
        ComboBox1.Items.AddRange({"0", "1", "2", "3", "4", "5"})
        ComboBox2.Items.AddRange({"Automatic", "Manual"})
        ' NumericUpDown caps Value at 100 by default and throws if a larger value is assigned.
        ' These three lines raise the limit to 4095 before any reply is written.
        numFFT_TL.Maximum = 4095
        numFFTtrigLevel.Maximum = 4095
        numFFT_MNT.Maximum = 4095
        RadioButton1.Text = "Enabled"
        RadioButton4.Text = "Enabled"
        ' The sample-rate row carries both the combo box and lblSR.
        AddRow("Sample rate:", ComboBox1, lblSR)
        AddRow("Attenuation mode:", ComboBox2)
        AddRow("Target level:", numFFT_TL)
        AddRow("Trigger level:", numFFTtrigLevel)
        AddRow("Minimum noise threshold:", numFFT_MNT)
        AddRow("FFT mode:", RadioButton1)
        AddRow("Damping mode:", RadioButton4)
    End Sub

    ''' <summary>
    ''' Each string is a command name and a field separated by a comma, all six under the ft prefix.
    ''' </summary>
    Protected Overrides Function ReadCommands() As String()
        Return {"ft,s", "ft,a", "ft,t", "ft,n", "ft,m", "ft,d"}
    End Function

End Class
