''' <summary>
''' Settings panel for the temperature alarm, not shown by the program yet: the reply parsers write its
''' controls only while panelInstance is set.
''' </summary>
Public Class TempAlarmPanel
    Inherits TaskPanelBase

    Public Shared panelInstance As TempAlarmPanel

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

End Class
