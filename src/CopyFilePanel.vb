''' <summary>
''' Settings panel for the device information. The Settings menu opens it; the reply parsers write its
''' controls only while panelInstance is set.
''' </summary>
Public Class CopyFilePanel
    Inherits TaskPanelBase

    ''' <summary>
    ''' Holds the one panel GetInstance hands out. Being Public and Shared, any code can clear it,
    ''' and the next GetInstance call then builds a fresh panel.
    ''' </summary>
    Public Shared panelInstance As CopyFilePanel

    Public Shared Function GetInstance() As CopyFilePanel
        If panelInstance Is Nothing Then
            panelInstance = New CopyFilePanel()
        End If
        Return panelInstance
    End Function

    Friend WithEvents lblDeviceFunction As New System.Windows.Forms.Label
    Friend WithEvents lblMeterFullScale As New System.Windows.Forms.Label
    Friend WithEvents lblModelNumber As New System.Windows.Forms.Label
    Friend WithEvents lblSerialNumber As New System.Windows.Forms.Label
    Friend WithEvents lblTPOption As New System.Windows.Forms.Label

    ''' <summary>
    ''' Builds the panel's content: each AddRow call puts one read-only label under its caption,
    ''' five rows in all.
    ''' </summary>
    Public Sub New()
        DescriptionTextBox.Text = "Reads the device information: serial and model numbers, device function, full scale and T/P option."
        GroupBox2.Text = "Device Information"
        AddRow("Serial number:", lblSerialNumber)
        AddRow("Model number:", lblModelNumber)
        AddRow("Device function:", lblDeviceFunction)
        AddRow("Full scale:", lblMeterFullScale)
        AddRow("T/P option:", lblTPOption)
    End Sub

    ''' <summary>
    ''' Five commands. Both mr,104 and mr,108 also appear in the list of GasTablePanel, so both
    ''' panels ask for those two values.
    ''' </summary>
    Protected Overrides Function ReadCommands() As String()
        Return {"di", "mr,1", "mr,2", "mr,104", "mr,108"}
    End Function

End Class
