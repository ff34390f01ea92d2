''' <summary>
''' Settings panel for the units and K-factor, not shown by the program yet: the reply parsers write its
''' controls only while panelInstance is set.
''' </summary>
Public Class FindDirectoriesPanel
    Inherits TaskPanelBase

    Public Shared panelInstance As FindDirectoriesPanel

    Public Shared Function GetInstance() As FindDirectoriesPanel
        If panelInstance Is Nothing Then
            panelInstance = New FindDirectoriesPanel()
        End If
        Return panelInstance
    End Function

    ''' <summary>
    ''' Names of the internal K-factor tables, indexed as numInternalIndex (0 to 100).
    ''' </summary>
    Friend Shared KF_II_Name(100) As String

    Friend WithEvents chbUseDensity As New System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox1 As New System.Windows.Forms.CheckBox
    Friend WithEvents cmbKFMode As New System.Windows.Forms.ComboBox
    Friend WithEvents cmbTimeBase As New System.Windows.Forms.ComboBox
    Friend WithEvents cmbVolUnits As New System.Windows.Forms.ComboBox
    Friend WithEvents lblKFIIName As New System.Windows.Forms.Label
    Friend WithEvents numInternalIndex As New System.Windows.Forms.NumericUpDown
    Friend WithEvents txtUDKfactor As New System.Windows.Forms.TextBox
    Friend WithEvents txtUDUfactor As New System.Windows.Forms.TextBox

End Class
