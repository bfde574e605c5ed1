' Placeholder (owned by issue 4): frmReportErrors, with only the members its callers use
Public Class frmReportErrors
    Inherits System.Windows.Forms.Form
End Class
