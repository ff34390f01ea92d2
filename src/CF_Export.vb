''' <summary>
''' The configuration export form. The program does not open it yet; the reply parsers reach
''' its default instance and write to it only while its flags are set.
''' </summary>
Public Class CF_Export
    Inherits System.Windows.Forms.Form

    Friend EE_Export_Active As Boolean
    Friend myIndex(85) As String
    Friend myValue(85) As String
    Friend WithEvents Timer2 As New System.Windows.Forms.Timer

End Class
