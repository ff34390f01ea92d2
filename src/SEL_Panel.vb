''' <summary>
''' Settings panel for the system event log, not shown by the program yet: the reply parsers write its
''' controls only while panelInstance is set.
''' </summary>
Public Class SEL_Panel
    Inherits TaskPanelBase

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

End Class
