''' <summary>
''' Settings panel for the optional outputs. The Settings menu opens it; the reply parsers write its
''' controls only while panelInstance is set.
''' </summary>
Public Class OptOutPanel
    Inherits TaskPanelBase

    Public Shared panelInstance As OptOutPanel

    Public Shared Function GetInstance() As OptOutPanel
        If panelInstance Is Nothing Then
            panelInstance = New OptOutPanel()
        End If
        Return panelInstance
    End Function

    Friend WithEvents cmbOptOut1 As New System.Windows.Forms.ComboBox
    Friend WithEvents cmbOptOut2 As New System.Windows.Forms.ComboBox

    Public Sub New()
        DescriptionTextBox.Text = "Reads what each optional digital output does."
        GroupBox2.Text = "Optional Outputs"
        Dim outputModes() As String = {"Disabled", "High Flow Alarm", "Low Flow Alarm", "Range Between H & L Flow", "Totalizer reading > limit", "Manual On"}
        cmbOptOut1.Items.AddRange(outputModes)
        cmbOptOut2.Items.AddRange(outputModes)
        cmbOptOut1.Width = 200
        cmbOptOut2.Width = 200
        AddRow("Output 1:", cmbOptOut1)
        AddRow("Output 2:", cmbOptOut2)
    End Sub

    Protected Overrides Function ReadCommands() As String()
        Return {"r,1,s", "r,2,s"}
    End Function

End Class
