''' <summary>
''' Settings panel for the pulse-width signal processing, not shown by the program yet: the reply parsers write its
''' controls only while panelInstance is set.
''' </summary>
Public Class PWM_DSP_Panel
    Inherits TaskPanelBase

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

End Class
