Imports System.Windows.Forms

''' <summary>Accounts as frmLogin and frmChangePassword use them, on the database made from the shipped script.</summary>
Public Class AccountTests
    ''' <summary>
    ''' xUnit builds a new instance of this class for each Fact, so the database is made sure of
    ''' before every test here.
    ''' </summary>
    Public Sub New()
        TradEConnectDC.DBHelper.EnsureDatabase()
    End Sub

    ''' <summary>
    ''' Runs the text through CLordPassword's encryption, so the assertions compare with the
    ''' Password column as stored rather than with the plain text.
    ''' </summary>
    Private Shared Function Encrypted(ByVal strText As String) As String
        Dim objPassword As New CLord.Utilities.CLordPassword()
        objPassword.PasswordToEncrypt = strText
        Return objPassword.EncryptPassword()
    End Function

    ''' <summary>
    ''' Types the old password, then the new one twice so that the new and the confirmation boxes
    ''' match, and invokes the private OK_Button_Click handler by reflection as a click on OK would,
    ''' with Nothing as sender; Find(...)(0) throws if no box of that name exists.
    ''' </summary>
    Private Shared Sub ChangePassword(ByVal frmChange As frmChangePassword, ByVal strOld As String, ByVal strNew As String)
        frmChange.Controls.Find("txtOldPassword", True)(0).Text = strOld
        frmChange.Controls.Find("txtNewPassword", True)(0).Text = strNew
        frmChange.Controls.Find("txtConfirmNewPassword", True)(0).Text = strNew
        GetType(frmChangePassword).GetMethod("OK_Button_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frmChange, New Object() {Nothing, EventArgs.Empty})
    End Sub

    ''' <summary>The user at the change-password dialog frmMain opens: types the old and the new password, presses OK.</summary>
    Private Class PasswordAnswer
        Inherits DialogAnswer

        Protected Overrides Sub Answer(ByVal frmOpen As Form)
            ' Only frmChangePassword is answered here, with ADMIN as the old password, so the
            ' change can succeed only while ADMIN's stored password is ADMIN; any other form goes
            ' to DialogAnswer's own Answer.
            If TypeOf frmOpen Is frmChangePassword Then
                ChangePassword(CType(frmOpen, frmChangePassword), "ADMIN", "SECRET2")
            Else
                MyBase.Answer(frmOpen)
            End If
        End Sub
    End Class

    ''' <summary>Types a login into a new login form and checks it as OK does; returns the form's result.</summary>
    Private Shared Function Login(ByVal strUserID As String, ByVal strPassword As String) As DialogResult
        Using frm As New frmLogin, objAnswer As New DialogAnswer
            Dim txtPassword As Control = frm.Controls.Find("txtPassword", True)(0)
            frm.Controls.Find("txtLoginID", True)(0).Text = strUserID
            txtPassword.Text = strPassword
            ' The Validated handler runs before Authenticate, in the order of leaving the password
            ' box and then pressing OK.
            GetType(frmLogin).GetMethod("txtPassword_Validated", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frm, New Object() {txtPassword, EventArgs.Empty})
            GetType(frmLogin).GetMethod("Authenticate", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frm, Nothing)
            ' Read before Using disposes the form: None means the login was refused, OK means it
            ' was taken.
            Return frm.DialogResult
        End Using
    End Function

    <Fact>
    Public Sub ChangedPasswordIsTheOneTheLoginTakes()
        ' ADMIN's stored password is kept so that Finally can write it back, even when an
        ' assertion fails, and leave the account as other tests find it.
        Dim strStored As String = CStr(TradEConnectDC.DBHelper.ExecuteScalar("SELECT Password FROM ttec_account WHERE User_ID = 'ADMIN'"))
        Try
            Using frmHome As New frmMain, objAnswer As New PasswordAnswer
                ' The status-bar user is set to ADMIN before the change is opened, so that the
                ' change is made for ADMIN's account.
                CType(frmHome.Controls.Find("sbarTradEConnect", True)(0), ToolStrip).Items("sbarPanUserID").Text = "ADMIN"
                GetType(frmMain).GetMethod("LoadChangeProgramPassword", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frmHome, Nothing)
            End Using
            Assert.Equal(Encrypted("SECRET2"), TradEConnectDC.DBHelper.ExecuteScalar("SELECT Password FROM ttec_account WHERE User_ID = 'ADMIN'"))
            ' After the change, the old password is refused and the new one is taken.
            Assert.Equal(DialogResult.None, Login("ADMIN", "ADMIN"))
            Assert.Equal(DialogResult.OK, Login("ADMIN", "SECRET2"))
        Finally
            TradEConnectDC.DBHelper.ExecuteNonQuery("UPDATE ttec_account SET Password = @p0 WHERE User_ID = 'ADMIN'", strStored)
        End Try
    End Sub
End Class
