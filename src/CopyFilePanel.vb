''' <summary>
''' Settings panel for the device information, not shown by the program yet: the reply parsers write its
''' controls only while panelInstance is set.
''' </summary>
Public Class CopyFilePanel
    Inherits TaskPanelBase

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

End Class
