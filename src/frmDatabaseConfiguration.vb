Imports System.IO
Imports CalnoRix.Utilities

''' <summary>
''' The network version's database settings (server and database), written to CalnorixConfig.ini in the system
''' directory; the program asks for them while that file is missing.
''' </summary>
Public Class frmDatabaseConfiguration
    Inherits System.Windows.Forms.Form

    Private txtServer As New TextBox
    Private txtDatabase As New TextBox
    Private WithEvents btnSave As New Button
    Private WithEvents btnCancel As New Button

    ''' <summary>
    ''' Only the database name is prefilled from the registry reader. The server box starts empty,
    ''' so the user must always type a server before Save is accepted.
    ''' </summary>
    Public Sub New()
        txtDatabase.Text = CalnoRixRegReader.getDatabaseName
        Text = "iTradeConnect - Database Configuration"
        FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        MaximizeBox = False
        MinimizeBox = False
        ClientSize = New Size(380, 120)
        ' Each label and box pair sits 30 pixels below the last, so the rows are at 12 and 42.
        ' Each label is nudged 3 pixels down to line up with its box's text.
        Dim intTop As Integer = 12
        For Each objField As KeyValuePair(Of String, TextBox) In New KeyValuePair(Of String, TextBox)() { _
                New KeyValuePair(Of String, TextBox)("Database Server :", txtServer), New KeyValuePair(Of String, TextBox)("Database Name :", txtDatabase)}
            Dim lblField As New Label
            lblField.Text = objField.Key
            lblField.Location = New Point(12, intTop + 3)
            lblField.AutoSize = True
            Controls.Add(lblField)
            objField.Value.SetBounds(140, intTop, 228, 22)
            Controls.Add(objField.Value)
            intTop += 30
        Next
        btnSave.Text = "Save"
        btnSave.SetBounds(212, 82, 75, 26)
        btnCancel.Text = "Cancel"
        btnCancel.SetBounds(293, 82, 75, 26)
        ' Cancel closes the modal dialog by itself. Save has no DialogResult, so a failed check
        ' keeps the dialog open.
        btnCancel.DialogResult = Windows.Forms.DialogResult.Cancel
        Controls.AddRange(New Control() {btnSave, btnCancel})
        AcceptButton = btnSave
        CancelButton = btnCancel
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        ' Input that is only whitespace counts as blank.
        If txtServer.Text.Trim = "" Or txtDatabase.Text.Trim = "" Then
            MessageBox.Show("Please enter the database server and the database name.", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        ' Any existing file is overwritten. The file name is appended with no separator, so the
        ' directory value must already end with one.
        File.WriteAllLines(CalnoRixRegReader.getSystemDirectory & "CalnorixConfig.ini", New String() {"[Database]", _
            "Server=" & txtServer.Text.Trim, "Database=" & txtDatabase.Text.Trim})
        ' This closes the dialog only after the write succeeded.
        DialogResult = Windows.Forms.DialogResult.OK
    End Sub
End Class
