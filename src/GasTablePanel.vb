''' <summary>
''' Settings panel for the gas table, not shown by the program yet: the reply parsers write its
''' controls only while panelInstance is set.
''' </summary>
Public Class GasTablePanel
    Inherits TaskPanelBase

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

End Class
