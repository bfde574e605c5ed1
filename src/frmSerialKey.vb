''' <summary>Asks for the activation (serial) key; SerialKey is what was entered, DialogResult tells OK from Cancel.</summary>
Public Class frmSerialKey
    Inherits System.Windows.Forms.Form

    Private txtSerialKey As New TextBox
    Private WithEvents btnOK As New Button
    Private WithEvents btnCancel As New Button

    Public Sub New()
        Text = "iTradeConnect - Activation Key"
        FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        MaximizeBox = False
        MinimizeBox = False
        ClientSize = New Size(420, 110)
        Dim lblSerialKey As New Label
        lblSerialKey.Text = "Please enter the activation key of this mailbox:"
        lblSerialKey.Location = New Point(12, 12)
        lblSerialKey.AutoSize = True
        txtSerialKey.SetBounds(12, 36, 396, 22)
        btnOK.Text = "OK"
        btnOK.SetBounds(252, 72, 75, 26)
        btnCancel.Text = "Cancel"
        btnCancel.SetBounds(333, 72, 75, 26)
        btnCancel.DialogResult = Windows.Forms.DialogResult.Cancel
        Controls.AddRange(New Control() {lblSerialKey, txtSerialKey, btnOK, btnCancel})
        ' Through AcceptButton, Enter runs btnOK_Click, so the empty-key check also covers the
        ' keyboard. Through CancelButton, Esc closes with Cancel and checks nothing.
        AcceptButton = btnOK
        CancelButton = btnCancel
    End Sub

    Public Property SerialKey() As String
        Get
            ' The getter trims, so a key of only spaces reads as empty and btnOK_Click refuses it.
            Return txtSerialKey.Text.Trim
        End Get
        Set(ByVal value As String)
            ' The setter stores the value untrimmed. Surrounding spaces show in the box but are
            ' dropped when the property is read back.
            txtSerialKey.Text = value
        End Set
    End Property

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        If SerialKey = "" Then
            MessageBox.Show("Please enter the activation key.", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        ' Only a non-empty trimmed key reaches this line, which closes the modal dialog with OK.
        ' The earlier Exit Sub leaves the dialog open.
        DialogResult = Windows.Forms.DialogResult.OK
    End Sub
End Class
