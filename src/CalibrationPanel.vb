''' <summary>
''' Settings panel for the calibration. The Settings menu opens it; the reply parsers write its
''' controls only while panelInstance is set.
''' </summary>
Public Class CalibrationPanel
    Inherits TaskPanelBase

    Public Shared panelInstance As CalibrationPanel

    ''' <summary>
    ''' The first call creates the panel and sets panelInstance, so from then on the parsers' panel
    ''' writes take effect.
    ''' </summary>
    Public Shared Function GetInstance() As CalibrationPanel
        If panelInstance Is Nothing Then
            panelInstance = New CalibrationPanel()
        End If
        Return panelInstance
    End Function

    ''' <summary>
    ''' Shows the C,T reply; a "Z" reply resets it to "0.0".
    ''' </summary>
    Friend WithEvents lblCalTimer As New System.Windows.Forms.Label
    Friend WithEvents numPUDelay As New System.Windows.Forms.NumericUpDown
    Friend WithEvents txtFDatSTD As New System.Windows.Forms.TextBox
    Friend WithEvents txtFSrange As New System.Windows.Forms.TextBox
    Friend WithEvents txtHFcutOff As New System.Windows.Forms.TextBox
    Friend WithEvents txtLowFlowCO As New System.Windows.Forms.TextBox

    Public Sub New()
        DescriptionTextBox.Text = "Reads the calibration settings: full scale, power-on delay, low flow cutoff, calibration timer, high frequency cutoff and flow at STD."
        GroupBox2.Text = "Calibration"
        ' The C,P parser sets Value from the reply, and a Value above Maximum throws; the default
        ' maximum of 100 would reject a reply such as "CP:120".
        numPUDelay.Maximum = 3600
        AddRow("Full scale flow (L/min):", txtFSrange)
        AddRow("Power-on delay:", numPUDelay)
        AddRow("Low flow cutoff (%FS):", txtLowFlowCO)
        AddRow("Calibration timer:", lblCalTimer)
        AddRow("High frequency cutoff:", txtHFcutOff)
        AddRow("Flow at STD:", txtFDatSTD)
    End Sub

    Protected Overrides Function ReadCommands() As String()
        ' The replies are matched by the ComPorts parsers on headers such as CF, CP, CL, CT, CSO
        ' and D.
        Return {"c,f", "c,p", "c,l", "c,t", "f", "cs,o"}
    End Function

End Class
