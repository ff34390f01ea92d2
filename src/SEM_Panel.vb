''' <summary>
''' Settings panel for the system event mask, not shown by the program yet: the reply parsers write its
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

End Class
