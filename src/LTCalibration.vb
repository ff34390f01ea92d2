''' <summary>
''' The linearization table calibration form. The program does not open it yet; the reply parsers reach
''' its default instance and write to it only while its flags are set.
''' </summary>
Public Class LTCalibration
    Inherits System.Windows.Forms.Form

    Friend EELoadActive As Boolean
    Friend FValue(10) As String
    Friend PFS(10) As String
    Friend WithEvents ProgressBar1 As New System.Windows.Forms.ProgressBar
    Friend txtFreqVal() As System.Windows.Forms.TextBox = Enumerable.Range(0, 11).Select(Function(i) New System.Windows.Forms.TextBox()).ToArray()
    Friend txtPFS() As System.Windows.Forms.TextBox = Enumerable.Range(0, 11).Select(Function(i) New System.Windows.Forms.TextBox()).ToArray()

End Class
