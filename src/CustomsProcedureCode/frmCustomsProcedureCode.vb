' Placeholder (owned by issue 6): frmCustomsProcedureCode, with only the members its callers use
Namespace Global.CustomsProcedureCode

    Public Class frmCustomsProcedureCode
        Inherits System.Windows.Forms.Form
    End Class
End Namespace
