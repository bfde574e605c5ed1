' Placeholder (owned by issue 9): frmMain's code-import member, with only the members its callers use
Imports System.Data.SqlClient

Partial Public Class frmMain

    Private Sub ImportHSCodes(ByVal dtTable As DataTable, ByVal destConnection As SqlConnection, ByVal trans As SqlTransaction)
        Throw New NotImplementedException("Pending")
    End Sub
End Class
