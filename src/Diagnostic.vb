''' <summary>
''' The diagnostics form. The program does not open it yet; the reply parsers reach
''' its default instance and write to it only while its flags are set.
''' </summary>
Public Class Diagnostic
    Inherits System.Windows.Forms.Form

    Friend FormCompLoaded As Boolean
    Friend lblDescr() As System.Windows.Forms.Label = Enumerable.Range(0, 4).Select(Function(i) New System.Windows.Forms.Label()).ToArray()

End Class
