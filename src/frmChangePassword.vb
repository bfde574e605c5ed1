' Provides a dialog in which a user changes their program password. The caller sets FormUserID and
' then calls Bind_Controls, which loads that user's account record and creates the password
' encryptor. OK_Button_Click needs both objects, so Bind_Controls must run before the user
' confirms. On OK, the code checks that all three fields are filled and that the new password
' matches the confirmation. It then compares the encrypted old password with the stored one,
' encrypts the new password and saves it through the account object. Both buttons hide the form
' instead of closing it, so the caller can read DialogResult.
Option Explicit On

Imports CLord.Utilities
Public Class frmChangePassword
    Dim mstrUserID As String
    Dim mobjFormAccount As TradEConnectUC.Account
    Dim mobjPassword As CLordPassword
    Dim mstrEncryptedPassword As String

    Public WriteOnly Property FormUserID() As String
        Set(ByVal value As String)
            mstrUserID = value
        End Set
    End Property

    ''' <summary>
    ''' Focus set during Load may not take effect before the form is visible, so Bind_Controls sets
    ''' it again.
    ''' </summary>
    Public Sub frmChangePassword_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtOldPassword.Focus()
    End Sub

    Public Sub Bind_Controls()

        '-> New instance of the Account object.
        mobjFormAccount = New TradEConnectUC.Account
        mobjPassword = New CLordPassword

        Try
            '-> To retrieve the Account Record.
            mobjFormAccount.UserID = mstrUserID
            mobjFormAccount.LoadRecord()

            txtOldPassword.Focus()
        Catch ex As Exception
            ' A bare Throw rethrows the load failure with its original stack trace, so the caller
            ' must handle it.
            Throw
        Finally
        End Try
    End Sub


    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' The dialog is rejected if any one of the three fields is empty.
        If Len(txtOldPassword.Text) = 0 Or Len(txtNewPassword.Text) = 0 Or Len(txtConfirmNewPassword.Text) = 0 Then
            MessageBox.Show("Please enter Old Password, New Password and Confirm New Password.", "Change Program Password", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        '-> Check whether New Password is the same as ConfirmNewPassword?
        If txtNewPassword.Text <> txtConfirmNewPassword.Text Then
            MessageBox.Show("New Password should be the same as Confirm New Password.", "Change Program Password", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        '-> Check whether old password is the current password.
        mobjPassword.PasswordToEncrypt = txtOldPassword.Text
        mstrEncryptedPassword = mobjPassword.EncryptPassword()
        ' The stored password is kept in encrypted form, so the typed old password is encrypted
        ' and compared encrypted-to-encrypted.
        If mstrEncryptedPassword <> mobjFormAccount.Password Then
            MessageBox.Show("Old Password is not the Current Password.", "Change Program Password", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        '-> Encrypt  the New Password
        mstrEncryptedPassword = ""
        mobjPassword = Nothing
        mobjPassword = New CLordPassword
        mobjPassword.PasswordToEncrypt = txtNewPassword.Text
        mstrEncryptedPassword = mobjPassword.EncryptPassword()

        '-> Update the Account Table with the new Password.
        mobjFormAccount.ChangePassword(mstrUserID, mstrEncryptedPassword)


        '-> Return Form OK Button Get Clicked.
        mobjFormAccount = Nothing
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Hide()


    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        '-> Not to change the Program Password.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()

    End Sub
End Class
