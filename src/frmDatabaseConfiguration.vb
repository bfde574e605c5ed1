' Placeholder (owned by issue 4): frmDatabaseConfiguration, with only the members its callers use
Public Class frmDatabaseConfiguration
    Inherits System.Windows.Forms.Form
End Class
