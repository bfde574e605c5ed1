' Placeholder (owned by issue 10): frmRetsore, with only the members its callers use
Namespace Global.CalnoRix.ArchiveRestore

    Public Class frmRetsore
        Inherits System.Windows.Forms.Form
    End Class
End Namespace
