''' <summary>
''' Settings panel for the alarm and error register, not shown by the program yet: the reply parsers write its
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

End Class
