''' <summary>
''' The gas mixture form. The program does not open it yet; the reply parsers reach
''' its default instance and write to it only while its flags are set.
''' </summary>
Public Class Mixture
    Inherits System.Windows.Forms.Form

    Friend MixDevInd As Integer
    Friend MixtureConfLoaded As Boolean
    ''' <summary>
    ''' 1-based device numbers of the mixture's devices; 0 is none.
    ''' </summary>
    Friend numDevNum() As System.Windows.Forms.NumericUpDown = Enumerable.Range(0, 65).Select(Function(i) New System.Windows.Forms.NumericUpDown With {.Maximum = 65}).ToArray()

End Class
