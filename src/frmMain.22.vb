' Placeholder (owned by issue 9): frmMain's spreadsheet and code-import members, with only the members its callers use
Imports System.Data.SqlClient

Partial Public Class frmMain

    Private Function FormatFileSize(ByVal lngSize As Long) As String
        Throw New NotImplementedException("Pending")
    End Function

    Private Function fn_DirectFetchExcelFile(ByVal strFileName As String, ByVal strSheetName As String, ByRef dtTable As DataTable) As Boolean
        Throw New NotImplementedException("Pending")
    End Function

    Private Sub ImportHSCodes(ByVal dtTable As DataTable, ByVal destConnection As SqlConnection, ByVal trans As SqlTransaction)
        Throw New NotImplementedException("Pending")
    End Sub
End Class
