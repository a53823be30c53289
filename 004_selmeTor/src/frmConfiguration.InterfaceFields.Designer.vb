Partial Class frmConfiguration
    Inherits System.Windows.Forms.Form

    Friend WithEvents chkIFCExchangeAutodiscover As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtIFCExchangePassword As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtIFCExchangeAccount As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtIFCExchangeDomain As System.Windows.Forms.TextBox
    Friend WithEvents labQRCodeBookingURL As System.Windows.Forms.Label
    Friend WithEvents txtQRCodeBookingURL As System.Windows.Forms.TextBox
    Friend WithEvents labPrivateMessage As System.Windows.Forms.Label
    Friend WithEvents txtDefaultPrivateMessage As System.Windows.Forms.TextBox
    Friend WithEvents cboIFCEncoding As System.Windows.Forms.ComboBox
    Friend WithEvents labIFCEncoding As System.Windows.Forms.Label
    Friend WithEvents txtIFCSeparationChar As System.Windows.Forms.TextBox
    Friend WithEvents labIFCSeparationChar As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtDaysInAdvance As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
End Class
