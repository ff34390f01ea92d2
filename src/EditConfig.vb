''' <summary>
''' The EE configuration editor form. The program does not open it yet; the reply parsers reach
''' its default instance and write to it only while its flags are set.
''' </summary>
Public Class EditConfig
    Inherits System.Windows.Forms.Form

    Friend ReadyToReadEE As Boolean
    Friend txtBoxes() As System.Windows.Forms.TextBox = Enumerable.Range(0, 13).Select(Function(i) New System.Windows.Forms.TextBox()).ToArray()

End Class
