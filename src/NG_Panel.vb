''' <summary>
''' Settings panel for the natural gas, not shown by the program yet: the reply parsers write its
''' controls only while panelInstance is set.
''' </summary>
Public Class NG_Panel
    Inherits TaskPanelBase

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

End Class
