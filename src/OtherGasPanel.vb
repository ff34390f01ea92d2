''' <summary>
''' Settings panel for the other gas. The Settings menu opens it; the reply parsers write its
''' controls only while panelInstance is set.
''' </summary>
Public Class OtherGasPanel
    Inherits TaskPanelBase

    ''' <summary>
    ''' Holds the one instance that GetInstance creates on its first call. Nothing here clears it,
    ''' so it stays set once the Other Gas menu item has run.
    ''' </summary>
    Public Shared panelInstance As OtherGasPanel

    Public Shared Function GetInstance() As OtherGasPanel
        If panelInstance Is Nothing Then
            panelInstance = New OtherGasPanel()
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
        DescriptionTextBox.Text = "Reads the other gas settings: the density mode and the values of its G, R, C, Z and W replies."
        GroupBox2.Text = "Other Gas"
        RadioButton1.Text = "0"
        RadioButton2.Text = "Other"
        ' Both buttons share one row container, so they form a single group: checking one clears
        ' the other.
        AddRow("Density mode:", RadioButton1, RadioButton2)
        AddRow("G:", TextBox1)
        AddRow("R:", TextBox2)
        ' C gets two boxes in its row; G, R, Z and W get one each.
        AddRow("C:", TextBox3, TextBox4)
        AddRow("Z:", TextBox5)
        AddRow("W:", TextBox6)
    End Sub

    Protected Overrides Function ReadCommands() As String()
        ' These are queued in this order when the panel loads and again on Reset Values. Because
        ' the list is not empty, Set Values stays hidden.
        Return {"og,m", "og,g", "og,r", "og,c", "og,z", "og,w"}
    End Function

End Class
