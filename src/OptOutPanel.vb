''' <summary>
''' Settings panel for the optional outputs, not shown by the program yet: the reply parsers write its
''' controls only while panelInstance is set.
''' </summary>
Public Class OptOutPanel
    Inherits TaskPanelBase

    Public Shared panelInstance As OptOutPanel

    Public Shared Function GetInstance() As OptOutPanel
        If panelInstance Is Nothing Then
            panelInstance = New OptOutPanel()
        End If
        Return panelInstance
    End Function

    Friend WithEvents cmbOptOut1 As New System.Windows.Forms.ComboBox
    Friend WithEvents cmbOptOut2 As New System.Windows.Forms.ComboBox

End Class
