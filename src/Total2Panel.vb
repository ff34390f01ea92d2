''' <summary>
''' Settings panel for the totalizer 2, not shown by the program yet: the reply parsers write its
''' controls only while panelInstance is set.
''' </summary>
Public Class Total2Panel
    Inherits TaskPanelBase

    Public Shared panelInstance As Total2Panel

    Public Shared Function GetInstance() As Total2Panel
        If panelInstance Is Nothing Then
            panelInstance = New Total2Panel()
        End If
        Return panelInstance
    End Function

End Class
