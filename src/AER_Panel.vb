''' <summary>
''' Settings panel for the Auto Event Response. The Settings menu opens it; the reply parsers write its
''' controls only while panelInstance is set.
''' </summary>
Public Class AER_Panel
    Inherits TaskPanelBase

    Public Shared panelInstance As AER_Panel

    Public Shared Function GetInstance() As AER_Panel
        If panelInstance Is Nothing Then
            panelInstance = New AER_Panel()
        End If
        Return panelInstance
    End Function

    Friend chkMask() As System.Windows.Forms.CheckBox = Enumerable.Range(0, 14).Select(Function(i) New System.Windows.Forms.CheckBox()).ToArray()
    Friend Ulabels() As System.Windows.Forms.Label = Enumerable.Range(0, 14).Select(Function(i) New System.Windows.Forms.Label()).ToArray()

    Public Sub New()
        DescriptionTextBox.Text = "Reads the Auto Event Response: for each event bit, its mask (ticked when the mask bit is set) and its state (a red X when set, a green O when clear)."
        GroupBox2.Text = "Auto Event Response"
        For i As Integer = 0 To 13
            AddRow("Bit " & i & ":", chkMask(i), Ulabels(i))
        Next
    End Sub

    Protected Overrides Function ReadCommands() As String()
        Return {"dm", "d", "de"}
    End Function

End Class
