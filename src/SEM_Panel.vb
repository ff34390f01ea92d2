''' <summary>
''' Settings panel for the system event mask. The Settings menu opens it; the reply parsers write its
''' controls only while panelInstance is set.
''' </summary>
Public Class SEM_Panel
    Inherits TaskPanelBase

    Public Shared panelInstance As SEM_Panel

    Public Shared Function GetInstance() As SEM_Panel
        If panelInstance Is Nothing Then
            panelInstance = New SEM_Panel()
        End If
        Return panelInstance
    End Function

    Friend chkMask() As System.Windows.Forms.CheckBox = Enumerable.Range(0, 16).Select(Function(i) New System.Windows.Forms.CheckBox()).ToArray()

    Public Sub New()
        DescriptionTextBox.Text = "Reads the system event mask: a bit is ticked when it is set."
        GroupBox2.Text = "System Event Mask"
        For i As Integer = 0 To 15
            AddRow("Bit " & i & ":", chkMask(i))
        Next
    End Sub

    Protected Overrides Function ReadCommands() As String()
        Return {"dl", "sl,m"}
    End Function

End Class
