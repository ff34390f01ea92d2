''' <summary>
''' Settings panel for the FFT signal processing, not shown by the program yet: the reply parsers write its
''' controls only while panelInstance is set.
''' </summary>
Public Class FFT_DSP_Panel
    Inherits TaskPanelBase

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

End Class
