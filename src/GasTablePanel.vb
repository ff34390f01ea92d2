''' <summary>
''' Settings panel for the gas table. The Settings menu opens it; the reply parsers write its
''' controls only while panelInstance is set.
''' </summary>
Public Class GasTablePanel
    Inherits TaskPanelBase

    ''' <summary>
    ''' Built on demand by GetInstance and then reused, so repeated calls return the same labels.
    ''' </summary>
    Public Shared panelInstance As GasTablePanel

    Public Shared Function GetInstance() As GasTablePanel
        If panelInstance Is Nothing Then
            panelInstance = New GasTablePanel()
        End If
        Return panelInstance
    End Function

    Friend WithEvents lbCalibrationGas As New System.Windows.Forms.Label
    Friend WithEvents lbDateCalibrationDue As New System.Windows.Forms.Label
    Friend WithEvents lbGasStdDensity As New System.Windows.Forms.Label
    Friend WithEvents lblDateCalibrated As New System.Windows.Forms.Label
    Friend WithEvents lblOpGasKFRelN2 As New System.Windows.Forms.Label

    ''' <summary>
    ''' Every row is a label, so this panel only shows values and takes no edits.
    ''' </summary>
    Public Sub New()
        DescriptionTextBox.Text = "Reads the gas table: density at standard conditions, calibration gas, calibration dates and the K-factor relative to N2."
        GroupBox2.Text = "Gas Table"
        AddRow("Density at STD:", lbGasStdDensity)
        AddRow("Calibration gas:", lbCalibrationGas)
        AddRow("Date calibrated:", lblDateCalibrated)
        AddRow("Calibration due:", lbDateCalibrationDue)
        AddRow("K-factor relative to N2:", lblOpGasKFRelN2)
    End Sub

    ''' <summary>
    ''' Five mr reads for five labels. Both mr,104 and mr,108 are also in CopyFilePanel's list, so
    ''' both panels ask for them.
    ''' </summary>
    Protected Overrides Function ReadCommands() As String()
        Return {"mr,104", "mr,105", "mr,108", "mr,109", "mr,110"}
    End Function

End Class
