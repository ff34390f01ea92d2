''' <summary>
''' Settings panel for the flowing fluid, not shown by the program yet: the reply parsers write its
''' controls only while panelInstance is set.
''' </summary>
Public Class FF_Panel
    Inherits TaskPanelBase

    Public Shared panelInstance As FF_Panel

    Public Shared Function GetInstance() As FF_Panel
        If panelInstance Is Nothing Then
            panelInstance = New FF_Panel()
        End If
        Return panelInstance
    End Function

End Class
