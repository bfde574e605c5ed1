Imports System.Windows.Forms

''' <summary>The database backup settings form.</summary>
Public Class DBBackupTests
    <Fact>
    Public Sub CancelClosesTheFormWithNoBackupPath()
        Dim frm As New frmDBBackup
        frm.Show()
        CType(frm.Controls.Find("btnCancel", True)(0), Button).PerformClick()
        Assert.True(frm.IsDisposed)
    End Sub
End Class
