''' <summary>
''' Settings panel for the system event log. The Settings menu opens it; the reply parsers write its
''' controls only while panelInstance is set.
''' </summary>
Public Class SEL_Panel
    Inherits TaskPanelBase

    ''' <summary>
    ''' Holds the one instance that GetInstance creates on its first call. Nothing here clears it,
    ''' so it stays set once the event log menu item has run.
    ''' </summary>
    Public Shared panelInstance As SEL_Panel

    Public Shared Function GetInstance() As SEL_Panel
        If panelInstance Is Nothing Then
            panelInstance = New SEL_Panel()
        End If
        Return panelInstance
    End Function

    Friend WithEvents lblDate As New System.Windows.Forms.Label
    Friend WithEvents lblEventCode As New System.Windows.Forms.Label
    Friend WithEvents lblEventDesc As New System.Windows.Forms.Label
    Friend WithEvents lblSEL_CI As New System.Windows.Forms.Label
    Friend WithEvents lblSEL_RC As New System.Windows.Forms.Label
    Friend WithEvents lblTime As New System.Windows.Forms.Label
    Friend WithEvents NumericUpDown1 As New System.Windows.Forms.NumericUpDown
    Friend WithEvents RadioButton1 As New System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As New System.Windows.Forms.RadioButton

    Public Sub New()
        DescriptionTextBox.Text = "Reads the system event log: its current index and reset condition, the record chosen below, and the loop mode. Reset Values reads the record chosen."
        GroupBox2.Text = "System Event Log"
        ' With Minimum at 0, records 0 to 255 can be chosen; a Value outside that range throws
        ' ArgumentOutOfRangeException.
        NumericUpDown1.Maximum = 255
        RadioButton1.Text = "Enabled"
        RadioButton2.Text = "Disabled"
        AddRow("Current index:", lblSEL_CI)
        AddRow("Reset condition:", lblSEL_RC)
        AddRow("Record:", NumericUpDown1)
        AddRow("Date:", lblDate)
        AddRow("Time:", lblTime)
        AddRow("Event code:", lblEventCode)
        AddRow("Event:", lblEventDesc)
        ' Both buttons share one row container, so checking Enabled clears Disabled and the
        ' reverse.
        AddRow("Loop mode:", RadioButton1, RadioButton2)
    End Sub

    Protected Overrides Function ReadCommands() As String()
        ' The record number is read each time the list is built. At load the record is 0, giving
        ' "sl,r,0". After choosing 17 and pressing Reset Values, the command is "sl,r,17".
        Return {"sl,s", "sl,l", "sl,r," & NumericUpDown1.Value}
    End Function

End Class
