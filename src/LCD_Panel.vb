''' <summary>
''' Settings panel for the LCD. The Settings menu opens it; the reply parsers write its
''' controls only while panelInstance is set.
''' </summary>
Public Class LCD_Panel
    Inherits TaskPanelBase

    ''' <summary>
    ''' Holds the one instance that GetInstance creates on its first call. Nothing here clears it,
    ''' so it stays set once the LCD menu item has run.
    ''' </summary>
    Public Shared panelInstance As LCD_Panel

    Public Shared Function GetInstance() As LCD_Panel
        If panelInstance Is Nothing Then
            panelInstance = New LCD_Panel()
        End If
        Return panelInstance
    End Function

    ''' <summary>
    ''' There are thirteen check boxes, indexes 0 to 12, and New gives each one its own mask bit
    ''' row.
    ''' </summary>
    Friend chkMask() As System.Windows.Forms.CheckBox = Enumerable.Range(0, 13).Select(Function(i) New System.Windows.Forms.CheckBox()).ToArray()
    Friend WithEvents ComboBox1 As New System.Windows.Forms.ComboBox
    Friend WithEvents NumericUpDown1 As New System.Windows.Forms.NumericUpDown
    Friend WithEvents NumLCD_BL As New System.Windows.Forms.NumericUpDown
    Friend WithEvents NumLCDContrast As New System.Windows.Forms.NumericUpDown

    Public Sub New()
        DescriptionTextBox.Text = "Reads the LCD settings: mode, the LT value, contrast, backlight and the mask of what it shows."
        GroupBox2.Text = "LCD"
        ComboBox1.Items.AddRange({"S", "Other"})
        ' With Minimum left at 0, Value accepts only 0 to 4095; assigning a value outside that
        ' range throws ArgumentOutOfRangeException. The same holds for NumLCDContrast and
        ' NumLCD_BL.
        NumericUpDown1.Maximum = 4095
        NumLCDContrast.Maximum = 4095
        NumLCD_BL.Maximum = 4095
        AddRow("Mode:", ComboBox1)
        AddRow("LT value:", NumericUpDown1)
        AddRow("Contrast:", NumLCDContrast)
        AddRow("Backlight:", NumLCD_BL)
        For i As Integer = 0 To 12
            AddRow("Mask bit " & i & ":", chkMask(i))
        Next
    End Sub

    Protected Overrides Function ReadCommands() As String()
        ' These are queued in this order when the panel loads and again on Reset Values. Because
        ' the list is not empty, the base class hides Set Values.
        Return {"l,m", "l,t", "l,c", "l,b", "l,s", "mr,28"}
    End Function

End Class
