''' <summary>
''' Settings panel for the temperature alarm. The Settings menu opens it; the reply parsers write its
''' controls only while panelInstance is set.
''' </summary>
Public Class TempAlarmPanel
    Inherits TaskPanelBase

    ''' <summary>
    ''' GetInstance sets this field, and the tests reset it to Nothing for every TaskPanelBase
    ''' subclass by looking up the name panelInstance through reflection. So the field must keep
    ''' this name and stay Public Shared.
    ''' </summary>
    Public Shared panelInstance As TempAlarmPanel

    ''' <summary>
    ''' Creates the panel on the first call and returns that same panel afterwards. The Settings
    ''' menu, the parsers and the tests' Read therefore all share one set of controls until
    ''' panelInstance is cleared.
    ''' </summary>
    Public Shared Function GetInstance() As TempAlarmPanel
        If panelInstance Is Nothing Then
            panelInstance = New TempAlarmPanel()
        End If
        Return panelInstance
    End Function

    Friend WithEvents CheckBox3 As New System.Windows.Forms.CheckBox
    Friend WithEvents NumericUpDown1 As New System.Windows.Forms.NumericUpDown
    Friend WithEvents RadioButton1 As New System.Windows.Forms.RadioButton
    Friend WithEvents txtAlarmHTL As New System.Windows.Forms.TextBox
    Friend WithEvents txtAlarmLTL As New System.Windows.Forms.TextBox

    Public Sub New()
        DescriptionTextBox.Text = "Reads the status of the temperature alarm: mode, limits, action delay and latch."
        GroupBox2.Text = "Temperature Alarm"
        ' Raises the NumericUpDown cap from its default of 100. Assigning a Value above Maximum
        ' throws, so the delay shown here can be at most 3600 s.
        NumericUpDown1.Maximum = 3600
        RadioButton1.Text = "Enabled"
        AddRow("Mode:", RadioButton1)
        AddRow("High temperature limit:", txtAlarmHTL)
        AddRow("Low temperature limit:", txtAlarmLTL)
        AddRow("Action delay (s):", NumericUpDown1)
        AddRow("Latch:", CheckBox3)
    End Sub

    ''' <summary>
    ''' This is the only read queued when the panel opens. In the tests, a TAS:D,5,40,20,0 reply
    ''' puts 40 in txtAlarmHTL.
    ''' </summary>
    Protected Overrides Function ReadCommands() As String()
        Return {"ta,s"}
    End Function

End Class
