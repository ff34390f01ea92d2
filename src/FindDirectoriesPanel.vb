''' <summary>
''' Settings panel for the units and K-factor. The Settings menu opens it; the reply parsers write its
''' controls only while panelInstance is set.
''' </summary>
Public Class FindDirectoriesPanel
    Inherits TaskPanelBase

    ''' <summary>
    ''' Uses the same lazy single instance as the other panels: GetInstance builds it once and
    ''' reuses it until panelInstance is cleared.
    ''' </summary>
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

    Public Sub New()
        DescriptionTextBox.Text = "Reads the user-defined units and the K-factor: unit factor, time base, use of density, N2 rollback and the K-factor mode, table and value."
        GroupBox2.Text = "Units and K-Factor"
        ' The time base choices are listed as second, minute, hour.
        cmbTimeBase.Items.AddRange({"Second", "Minute", "Hour"})
        ' With this list order, index 0 is Disabled, 1 is Internal and 2 is User Defined.
        cmbKFMode.Items.AddRange({"Disabled", "Internal", "User Defined"})
        ' This matches the upper bound of the shared KF_II_Name array, whose 101 entries run from
        ' 0 to 100, so every selectable index names an existing slot. It equals the NumericUpDown
        ' default, so this line only makes the bound explicit.
        numInternalIndex.Maximum = 100
        AddRow("Time base:", cmbTimeBase)
        AddRow("User unit factor:", txtUDUfactor)
        AddRow("Use density:", chbUseDensity)
        AddRow("N2 rollback:", CheckBox1)
        AddRow("K-factor mode:", cmbKFMode)
        ' The table index and the label for its name share one row.
        AddRow("Internal table:", numInternalIndex, lblKFIIName)
        AddRow("User K-factor:", txtUDKfactor)
    End Sub

    ''' <summary>
    ''' Four mr reads, followed by the n and k,s commands.
    ''' </summary>
    Protected Overrides Function ReadCommands() As String()
        Return {"mr,23", "mr,22", "mr,24", "mr,49", "n", "k,s"}
    End Function

End Class
