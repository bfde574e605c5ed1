' Placeholder (owned by issue 4): frmAboutTradEConnect, with only the members its callers use
Public Class frmAboutTradEConnect
    Inherits System.Windows.Forms.Form
End Class
