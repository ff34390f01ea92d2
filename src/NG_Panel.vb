''' <summary>
''' Settings panel for the natural gas. The Settings menu opens it; the reply parsers write its
''' controls only while panelInstance is set.
''' </summary>
Public Class NG_Panel
    Inherits TaskPanelBase

    ''' <summary>
    ''' Holds the one instance that GetInstance creates on its first call. Nothing here clears it,
    ''' so it stays set once the Natural Gas menu item has run.
    ''' </summary>
    Public Shared panelInstance As NG_Panel

    Public Shared Function GetInstance() As NG_Panel
        If panelInstance Is Nothing Then
            panelInstance = New NG_Panel()
        End If
        Return panelInstance
    End Function

    Friend WithEvents RadioButton1 As New System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As New System.Windows.Forms.RadioButton
    Friend WithEvents TextBox1 As New System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As New System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As New System.Windows.Forms.TextBox
    Friend WithEvents TextBox4 As New System.Windows.Forms.TextBox
    Friend WithEvents TextBox5 As New System.Windows.Forms.TextBox
    Friend WithEvents TextBox6 As New System.Windows.Forms.TextBox

    Public Sub New()
        DescriptionTextBox.Text = "Reads the natural gas settings: the mode and the values of its D, G, F and R replies."
        GroupBox2.Text = "Natural Gas"
        RadioButton1.Text = "0"
        RadioButton2.Text = "Other"
        ' Both buttons sit in the same row container, so they form one group: checking one clears
        ' the other.
        AddRow("Mode:", RadioButton1, RadioButton2)
        AddRow("D:", TextBox1)
        AddRow("G:", TextBox2)
        ' F and R each get two boxes in one row, while D and G get one each.
        AddRow("F:", TextBox3, TextBox4)
        AddRow("R:", TextBox5, TextBox6)
    End Sub

    Protected Overrides Function ReadCommands() As String()
        ' These are queued in this order when the panel loads and again on Reset Values. Because
        ' the list is not empty, Set Values stays hidden.
        Return {"ng,m", "ng,d", "ng,g", "ng,f", "ng,r"}
    End Function

End Class
