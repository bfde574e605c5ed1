' Placeholder (owned by issue 6): frmCASCProductCode, with only the members its callers use
Namespace Global.CASCProductCode

    Public Class frmCASCProductCode
        Inherits System.Windows.Forms.Form
    End Class
End Namespace
