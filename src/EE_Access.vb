''' <summary>
''' The EE memory access form. The program does not open it yet; the reply parsers reach
''' its default instance and write to it only while its flags are set.
''' </summary>
Public Class EE_Access
    Inherits System.Windows.Forms.Form

    Friend EE_Access_Active As Boolean
    Friend WithEvents Label5 As New System.Windows.Forms.Label
    Friend WithEvents lblMR_Reply As New System.Windows.Forms.Label

End Class
