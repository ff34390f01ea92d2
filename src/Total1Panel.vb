''' <summary>
''' Settings panel for the totalizer 1. The Settings menu opens it; the reply parsers write its
''' controls only while panelInstance is set.
''' </summary>
Public Class Total1Panel
    Inherits TaskPanelBase

    ''' <summary>
    ''' GetInstance sets this field, and the tests reset it to Nothing for every TaskPanelBase
    ''' subclass by looking up the name panelInstance through reflection. So the field must keep
    ''' this name and stay Public Shared.
    ''' </summary>
    Public Shared panelInstance As Total1Panel

    ''' <summary>
    ''' Creates the panel once and returns that same panel on every later call, so replies and the
    ''' Settings menu reach the same controls.
    ''' </summary>
    Public Shared Function GetInstance() As Total1Panel
        If panelInstance Is Nothing Then
            panelInstance = New Total1Panel()
        End If
        Return panelInstance
    End Function

    Friend WithEvents CheckBox1 As New System.Windows.Forms.CheckBox
    Friend WithEvents lblLFU As New System.Windows.Forms.Label
    Friend WithEvents lblToalReading As New System.Windows.Forms.Label
    Friend WithEvents lblTVEU As New System.Windows.Forms.Label
    Friend WithEvents RadioButton1 As New System.Windows.Forms.RadioButton
    Friend WithEvents txtAlarmHFL As New System.Windows.Forms.TextBox
    Friend WithEvents txtAlarmLFL As New System.Windows.Forms.TextBox

    Public Sub New()
        DescriptionTextBox.Text = "Reads totalizer 1: mode, start flow, volume limit, pulse output delay and its reading."
        GroupBox2.Text = "Totalizer 1"
        RadioButton1.Text = "Enabled"
        AddRow("Mode:", RadioButton1)
        AddRow("Start at flow (%FS):", txtAlarmHFL)
        ' AddRow takes the text box and the unit label lblTVEU for this row. The reading row below
        ' pairs lblToalReading with lblLFU in the same way.
        AddRow("Volume limit:", txtAlarmLFL, lblTVEU)
        AddRow("Pulse output delay:", CheckBox1)
        AddRow("Reading:", lblToalReading, lblLFU)
    End Sub

    Protected Overrides Function ReadCommands() As String()
        ' These reads are queued in exactly this order, and the tests check it. A U:GAL/MIN reply
        ' to u, the first read, puts GAL in lblLFU.
        Return {"u", "t,s", "t,r"}
    End Function

End Class
