''' <summary>
''' Settings panel for the gas data. The Settings menu opens it; the reply parsers write its
''' controls only while panelInstance is set.
''' </summary>
Public Class GD_Panel
    Inherits TaskPanelBase

    Public Shared panelInstance As GD_Panel

    Public Shared Function GetInstance() As GD_Panel
        If panelInstance Is Nothing Then
            panelInstance = New GD_Panel()
        End If
        Return panelInstance
    End Function

    Friend WithEvents TextBox1 As New System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As New System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As New System.Windows.Forms.TextBox
    Friend WithEvents TextBox4 As New System.Windows.Forms.TextBox

    Public Sub New()
        DescriptionTextBox.Text = "Reads the gas data: molecular weight, critical temperature, critical pressure and the fourth value of the reply."
        GroupBox2.Text = "Gas Data"
        AddRow("Molecular weight:", TextBox1)
        AddRow("Critical temperature (F):", TextBox2)
        AddRow("Critical pressure (PSIA):", TextBox3)
        AddRow("Fourth value:", TextBox4)
    End Sub

    Protected Overrides Function ReadCommands() As String()
        Return {"g"}
    End Function

End Class
