''' <summary>
''' The RS-485 address search form. The program does not open it yet; the reply parsers reach
''' its default instance and write to it only while its flags are set.
''' </summary>
Public Class HW_RS485Find
    Inherits System.Windows.Forms.Form

    Friend AddressChanged_Success As Boolean
    Friend AddressFound As Boolean
    Friend NewAddressCheck_Request As Boolean
    Friend SearchAddress_Active As Boolean
    Friend WithEvents lblNotify1 As New System.Windows.Forms.Label
    Friend WithEvents lblReply As New System.Windows.Forms.Label
    Friend WithEvents txtNewAddress As New System.Windows.Forms.TextBox

End Class
