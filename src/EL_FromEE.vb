''' <summary>
''' The event log and auto-zero form. The program does not open it yet; the reply parsers reach
''' its default instance and write to it only while its flags are set.
''' </summary>
Public Class EL_FromEE
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One event-log record, as the "sl,r,N" reply fills it at index N.
    ''' </summary>
    Friend Structure EL_Record
        Friend EventIndex As String
        Friend EL_Date As String
        Friend EL_Time As String
        Friend EventCode As String
        Friend EventDescription As String
    End Structure

    Friend allELRecords(255) As EL_Record
    Friend EL_Active As Boolean
    Friend DoZeroNow_Active As Boolean
    Friend WithEvents Button2 As New System.Windows.Forms.Button
    Friend WithEvents Button5 As New System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As New System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As New System.Windows.Forms.Label
    Friend WithEvents Label5 As New System.Windows.Forms.Label
    Friend WithEvents lblDacZeroCounts As New System.Windows.Forms.Label
    Friend WithEvents NumericUpDown1 As New System.Windows.Forms.NumericUpDown With {.Maximum = 1023}
    Friend WithEvents ProgressBar1 As New System.Windows.Forms.ProgressBar With {.Maximum = 1024}
    Friend WithEvents Timer1 As New System.Windows.Forms.Timer

End Class
