' Placeholder (owned by issue 10): frmMain's scheduled backup members, with only the members its callers use
Partial Public Class frmMain

    Private Function GetBackupScheduleInfo() As Boolean
        Throw New NotImplementedException("Pending")
    End Function

    Private Function DB_DailySheduleBackUp(ByVal strBakFile As String, ByVal bolFlag As Boolean) As Boolean
        Throw New NotImplementedException("Pending")
    End Function
End Class
