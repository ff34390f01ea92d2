''' <summary>
''' Settings panel for the pulse output. The Settings menu opens it; the reply parsers write its
''' controls only while panelInstance is set.
''' </summary>
Public Class PulseOutput
    Inherits TaskPanelBase

    ''' <summary>
    ''' Holds the one instance that GetInstance creates on its first call. Nothing here clears it,
    ''' so it stays set once the Pulse Output menu item has run.
    ''' </summary>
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

    Public Sub New()
        DescriptionTextBox.Text = "Reads the pulse output: mode, start flow, units per pulse, active time and queue."
        GroupBox2.Text = "Pulse Output"
        RadioButton1.Text = "Enabled"
        AddRow("Mode:", RadioButton1)
        AddRow("Start flow:", txtStartFlow)
        ' lblHFU is a Label, so AddRow turns on its AutoSize and it widens to fit whatever text it
        ' is given. lblPoutQueue below works the same way.
        AddRow("Units per pulse:", txtAlarmHFL, lblHFU)
        AddRow("Active time:", txtAlarmLFL)
        AddRow("Queue:", lblPoutQueue)
    End Sub

    Protected Overrides Function ReadCommands() As String()
        ' Only these two commands are queued, in this order, when the panel loads and on Reset
        ' Values. Because the list is not empty, Set Values stays hidden.
        Return {"p,s", "p,q"}
    End Function

End Class
