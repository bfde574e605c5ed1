Imports System.Windows.Forms

''' <summary>The database backup settings form.</summary>
Public Class DBBackupTests
    <Fact>
    Public Sub CancelClosesTheFormWithABackupPath()
        Dim frm As New frmDBBackup
        frm.Show()
        ' A path is entered first, so Cancel must close and dispose the form even when a path is
        ' filled in.
        frm.Controls.Find("txtDBPath", True)(0).Text = "C:\Backup\TECSYSTEM_FULL_BACKUP.BAK"
        CType(frm.Controls.Find("btnCancel", True)(0), Button).PerformClick()
        Assert.True(frm.IsDisposed)
    End Sub
End Class
