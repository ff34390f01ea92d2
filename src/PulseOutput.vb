''' <summary>
''' Settings panel for the pulse output, not shown by the program yet: the reply parsers write its
''' controls only while panelInstance is set.
''' </summary>
Public Class PulseOutput
    Inherits TaskPanelBase

    Public Shared panelInstance As PulseOutput

    Public Shared Function GetInstance() As PulseOutput
        If panelInstance Is Nothing Then
            panelInstance = New PulseOutput()
        End If
        Return panelInstance
    End Function

    Friend WithEvents lblHFU As New System.Windows.Forms.Label
    Friend WithEvents lblPoutQueue As New System.Windows.Forms.Label
    Friend WithEvents RadioButton1 As New System.Windows.Forms.RadioButton
    Friend WithEvents txtAlarmHFL As New System.Windows.Forms.TextBox
    Friend WithEvents txtAlarmLFL As New System.Windows.Forms.TextBox
    Friend WithEvents txtStartFlow As New System.Windows.Forms.TextBox

End Class
