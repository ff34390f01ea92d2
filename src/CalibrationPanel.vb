''' <summary>
''' Settings panel for the calibration, not shown by the program yet: the reply parsers write its
''' controls only while panelInstance is set.
''' </summary>
Public Class CalibrationPanel
    Inherits TaskPanelBase

    Public Shared panelInstance As CalibrationPanel

    Public Shared Function GetInstance() As CalibrationPanel
        If panelInstance Is Nothing Then
            panelInstance = New CalibrationPanel()
        End If
        Return panelInstance
    End Function

    Friend WithEvents lblCalTimer As New System.Windows.Forms.Label
    Friend WithEvents numPUDelay As New System.Windows.Forms.NumericUpDown
    Friend WithEvents txtFSrange As New System.Windows.Forms.TextBox
    Friend WithEvents txtHFcutOff As New System.Windows.Forms.TextBox
    Friend WithEvents txtLowFlowCO As New System.Windows.Forms.TextBox

End Class
