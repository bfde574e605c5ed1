' Placeholder (owned by issue 6): PaneRight, the code panels' base, with only the members its callers use
Namespace Global.CalnoRix.Windows.Control.Base

    Public Class PaneRight
        Inherits UserControl
        Friend WithEvents PaneCaption1 As New PaneCaption
        Friend WithEvents PaneCaption2 As New PaneCaption
        Friend WithEvents lvList As New ListView
        Friend WithEvents btnAdd As New Button
        Friend WithEvents btnEdit As New Button
        Friend WithEvents btnDelete As New Button
        Friend WithEvents btnDuplicate As New Button
        Friend WithEvents btnFilters As New Button
        Friend WithEvents btnPrint As New Button

        Public Sub New()
            Controls.AddRange(New System.Windows.Forms.Control() {btnAdd, btnEdit, btnPrint, btnFilters, btnDelete, btnDuplicate, lvList, PaneCaption1, PaneCaption2})
        End Sub

        Protected Overridable Sub btnAdd_Click(ByVal sender As Object, ByVal e As EventArgs)
            Throw New NotImplementedException("Pending")
        End Sub

        Protected Overridable Sub btnDuplicate_Click(ByVal sender As Object, ByVal e As EventArgs)
            Throw New NotImplementedException("Pending")
        End Sub

        Protected Overridable Sub DeleteButton_Click(ByVal sender As Object, ByVal e As EventArgs)
            Throw New NotImplementedException("Pending")
        End Sub

        Protected Overridable Sub EditButton_Click(ByVal sender As Object, ByVal e As EventArgs)
            Throw New NotImplementedException("Pending")
        End Sub

        Protected Sub lvList_ColumnClick(ByVal sender As Object, ByVal e As ColumnClickEventArgs)
            Throw New NotImplementedException("Pending")
        End Sub

        Public Sub FillComboColumns()
            Throw New NotImplementedException("Pending")
        End Sub
    End Class
End Namespace
