''' <summary>
''' Settings panel for the LCD, not shown by the program yet: the reply parsers write its
''' controls only while panelInstance is set.
''' </summary>
Public Class LCD_Panel
    Inherits TaskPanelBase

    Public Shared panelInstance As LCD_Panel

    Public Shared Function GetInstance() As LCD_Panel
        If panelInstance Is Nothing Then
            panelInstance = New LCD_Panel()
        End If
        Return panelInstance
    End Function

    Friend chkMask() As System.Windows.Forms.CheckBox = Enumerable.Range(0, 13).Select(Function(i) New System.Windows.Forms.CheckBox()).ToArray()
    Friend WithEvents ComboBox1 As New System.Windows.Forms.ComboBox
    Friend WithEvents NumericUpDown1 As New System.Windows.Forms.NumericUpDown
    Friend WithEvents NumLCD_BL As New System.Windows.Forms.NumericUpDown
    Friend WithEvents NumLCDContrast As New System.Windows.Forms.NumericUpDown

End Class
