Imports System.Windows.Forms

' Mono's Windows Forms is not thread-safe (two file dialogs built at once on two threads collide in its file-system
' table), so test classes that open forms must not run in parallel.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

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
