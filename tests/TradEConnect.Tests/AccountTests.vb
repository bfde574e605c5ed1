Imports CalnoRix.Utilities
Imports TradEConnectUC

''' <summary>Accounts as frmLogin and frmChangePassword use them, on the database made from the shipped script.</summary>
Public Class AccountTests
    Public Sub New()
        TradEConnectDC.DBHelper.EnsureDatabase()
    End Sub

    ' frmLogin: txtPassword_Validated encrypts the (upper-cased) text; Authenticate loads the user and compares.
    Private Function LoginPasswordMatches(ByVal strUserID As String, ByVal strTyped As String, ByRef objAccount As Account) As Boolean
        Dim objPassword As New CalnoRixPassword()
        objPassword.PasswordToEncrypt = strTyped.ToUpper()
        Dim strEncryptdPassword As String = objPassword.EncryptPassword()
        objAccount = New Account()
        objAccount.UserID = strUserID
        objAccount.Password = strTyped
        objAccount.LoadRecord()
        Return objAccount.UserID <> Nothing AndAlso objAccount.Password = strEncryptdPassword
    End Function

    Private Function Encrypted(ByVal strText As String) As String
        Dim objPassword As New CLord.Utilities.CLordPassword()
        objPassword.PasswordToEncrypt = strText
        Return objPassword.EncryptPassword()
    End Function

    Private Sub ChangePassword(ByVal frmChange As frmChangePassword, ByVal strOld As String, ByVal strNew As String)
        frmChange.Controls.Find("txtOldPassword", True)(0).Text = strOld
        frmChange.Controls.Find("txtNewPassword", True)(0).Text = strNew
        frmChange.Controls.Find("txtConfirmNewPassword", True)(0).Text = strNew
        GetType(frmChangePassword).GetMethod("OK_Button_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frmChange, New Object() {Nothing, EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub SeededAdministratorLogsInWithPasswordAdmin()
        Dim objAccount As Account = Nothing
        Assert.True(LoginPasswordMatches("ADMIN", "admin", objAccount))
        Assert.Equal("ADM", objAccount.Role)
        Assert.Equal("Admin", objAccount.AccountTypeForMenu)
        Assert.Equal("", objAccount.CRNumber)
    End Sub

    <Fact>
    Public Sub SavedAccountLoadsAndChecksItsPassword()
        Dim strUserID As String = "U" & Guid.NewGuid().ToString("N").Substring(0, 12).ToUpper()
        Dim objNew As New Account(strUserID)
        objNew.Password = Encrypted("SECRET1")
        objNew.CRNumber = "CR" & strUserID
        objNew.MailboxID = "MBX" & strUserID
        objNew.AccountTypeForMenu = "GEN1"
        objNew.MailboxTypeForSequence = "SEQRANGE_B"
        objNew.Save()

        Dim objAccount As Account = Nothing
        Assert.True(LoginPasswordMatches(strUserID, "secret1", objAccount))
        Assert.Equal("CR" & strUserID, objAccount.CRNumber)
        Assert.Equal("SEQRANGE_B", objAccount.MailboxTypeForSequence)
        Assert.Equal(CalnoRixConstant.MinDate, objAccount.RegistrationDate)
        Assert.False(LoginPasswordMatches(strUserID, "SECRET2", objAccount))
        Assert.False(LoginPasswordMatches("NO" & strUserID, "SECRET1", objAccount))
        Assert.Null(objAccount.UserID)

        ' frmChangePassword checks the old password against the stored form and stores the new one's.
        Using frmChange As New frmChangePassword()
            frmChange.FormUserID = strUserID
            frmChange.Bind_Controls()
            ChangePassword(frmChange, "SECRET1", "SECRET2")
            Assert.Equal(System.Windows.Forms.DialogResult.OK, frmChange.DialogResult)
        End Using
        Assert.True(LoginPasswordMatches(strUserID, "SECRET2", objAccount))
        Assert.NotEqual(CalnoRixConstant.MinDate, objAccount.PasswordChangeDate)

        ' The login records its host; Update keeps it and the changed fields; Delete removes the user.
        objAccount.UpdateUserLoginStatus("LoggedIn", strUserID, 1, "host-a", "10.0.0.1", Now)
        objAccount.SerialKey = "KEY"
        objAccount.Update()
        Dim objReloaded As New Account(strUserID)
        objReloaded.LoadRecord()
        Assert.Equal(1, objReloaded.UserLoginStatus)
        Assert.Equal("host-a", objReloaded.UserLastLoginHostName)
        Assert.Equal("KEY", objReloaded.SerialKey)
        Assert.Equal(Encrypted("SECRET2"), objReloaded.Password)
        objReloaded.UpdateUserLoginStatus("LoggedOut", strUserID, 0, "", "", Now)
        Assert.Equal(0, objReloaded.UserLoginStatus)
        Assert.Equal("host-a", objReloaded.UserLastLoginHostName)

        AccountMgr.GetInstanceRefresh()
        Assert.Equal("MBX" & strUserID, AccountMgr.GetInstance.Item(strUserID).MailboxID)
        objReloaded.Delete()
        AccountMgr.GetInstanceRefresh()
        Assert.Null(AccountMgr.GetInstance.Item(strUserID))
    End Sub
End Class
