Imports CalnoRix.Utilities

' frmMain's main menu: every item built from the menu table reaches its job through its caption.
Partial Public Class frmMain

    Private Sub mnuTradEConnect_Click(ByVal sender As Object, ByVal e As EventArgs)
    End Sub
End Class
