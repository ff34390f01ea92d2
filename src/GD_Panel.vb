''' <summary>
''' Settings panel for the gas data, not shown by the program yet: the reply parsers write its
''' controls only while panelInstance is set.
''' </summary>
Public Class GD_Panel
    Inherits TaskPanelBase

    Public Shared panelInstance As GD_Panel

    Public Shared Function GetInstance() As GD_Panel
        If panelInstance Is Nothing Then
            panelInstance = New GD_Panel()
        End If
        Return panelInstance
    End Function

    Friend WithEvents TextBox1 As New System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As New System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As New System.Windows.Forms.TextBox
    Friend WithEvents TextBox4 As New System.Windows.Forms.TextBox

End Class
