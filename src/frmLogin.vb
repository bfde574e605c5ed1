Imports System
Imports System.IO
Imports System.Text
Imports System.Data
Imports System.ComponentModel
Imports CalnoRix.Utilities
Imports TradEConnectUC
Imports TradEConnectDC
Imports System.Security.Cryptography


''' <summary>
''' Runs the login dialog: it checks a login ID and password against the account record, enforces
''' activation-key licensing and a one-session-per-user rule, and can remember the last login ID in
''' an encrypted file. txtPassword_Validated encrypts the typed password into strEncryptdPassword,
''' and btnOK_Click then calls Authenticate, which compares that value with the account's Password
''' after LoadRecord. For non-ADMIN users, Authenticate calls Check_Serial_Key. If that leaves
''' bolIsSerialKeyOK False, it calls Enter_Serial_Key, which relies on Verify_Serial_Key; these
''' routines communicate through that field and the form's DialogResult. Results reach the rest of
''' the program through shared global variables and DialogResult, while fadeTimer animates opacity
''' on open and close.
''' </summary>
Public Class frmLogin

    Private mfrmMain As frmMain
    Private mobjAccount As TradEConnectUC.Account
    ''' <summary>
    ''' Holds the encrypted form of the last password typed, set in txtPassword_Validated.
    ''' Authenticate compares the loaded account's Password against it, so a successful login
    ''' depends on that handler having run after the final edit.
    ''' </summary>
    Private strEncryptdPassword As String = ""
    ''' <summary>
    ''' Counts wrong passwords for the lifetime of this form instance. Authenticate ends the process
    ''' when it reaches exactly 3.
    ''' </summary>
    Private intIncorrectPasswordCount As Integer = 0
    ''' <summary>
    ''' Selects the fade direction in fadeTimer_Tick: True fades in, False fades out.
    ''' </summary>
    Private bolIsShowing As Boolean = True
    ''' <summary>
    ''' Result flag shared by Check_Serial_Key, Enter_Serial_Key and Verify_Serial_Key. Authenticate
    ''' reads it to decide whether a new activation key must be entered.
    ''' </summary>
    Private bolIsSerialKeyOK As Boolean = False
    ''' <summary>
    ''' Path of the remembered-login file in the system directory; it holds the Base64 text from
    ''' Encrypt, one byte per character.
    ''' </summary>
    Dim strLastLogonUserFile As String = CalnoRixRegReader.getSystemDirectory & "objuser.dat"
    ''' <summary>
    ''' Fixed 8-byte initialisation vector used by both Encrypt and Decrypt. Both must use the same
    ''' value, or a file written by one cannot be read by the other.
    ''' </summary>
    Private ReadOnly IVector() As Byte = New Byte() {27, 9, 45, 27, 0, 72, 171, 54}
    Private m_key() As Byte
    Private m_iv() As Byte
    ''' <summary>
    ''' Text whose MD5 hash becomes the TripleDES key in Encrypt and Decrypt. Changing it makes any
    ''' existing remembered-login file unreadable, and Read_Current_Login_ID then returns an empty
    ''' ID.
    ''' </summary>
    Private Key As String = ""

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        mobjAccount = New TradEConnectUC.Account()
    End Sub

    Public Property LoginAccount() As TradEConnectUC.Account
        Get
            Return mobjAccount
        End Get
        Set(ByVal Value As TradEConnectUC.Account)
            mobjAccount = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Starts fully transparent so the fade timer can raise Opacity to 1 over several ticks.
    ''' </summary>
    Private Sub frmLogin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Opacity = 0
        Me.Activate()

        Me.Refresh()
        Me.fadeTimer.Start()

        Me.cbxRememberMe.Checked = False

        Me.Refresh()
        Me.txtLoginID.Focus()

        ' The remembered login ID is only loaded when the shared terminal-session flag is False. A
        ' non-empty decrypted ID fills the login box, ticks Remember Me and moves focus to the
        ' password. An unreadable file yields an empty ID and leaves the box unticked.
        If Not pbolIsTS Then
            If System.IO.File.Exists(strLastLogonUserFile) Then
                Dim strUserID As String
                strUserID = Me.Read_Current_Login_ID()
                If strUserID.Length <> 0 Then
                    Me.txtLoginID.Text = strUserID
                    Me.cbxRememberMe.Checked = True
                    Me.txtPassword.Focus()
                Else
                    Me.cbxRememberMe.Checked = False
                End If
            End If
        End If

        Me.Activate()
    End Sub

    Private Sub frmLogin_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Switches fadeTimer_Tick to fade-out mode. The close itself is not cancelled here.
        bolIsShowing = False
        Me.fadeTimer.Start()
    End Sub

    ''' <summary>
    ''' Copies a non-blank login ID into the account object. A whitespace-only entry leaves the
    ''' previous UserID in place.
    ''' </summary>
    Private Sub txtLoginID_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLoginID.Validated
        Dim objTextBox As System.Windows.Forms.TextBox
        objTextBox = CType(sender, System.Windows.Forms.TextBox)

        ' Replaces the account object with a fresh one when no UserID has been set yet.
        If Me.mobjAccount.UserID Is Nothing Then
            Me.mobjAccount = New TradEConnectUC.Account()
        End If

        If Len(Trim(objTextBox.Text)) <> 0 Then
            Me.mobjAccount.UserID = objTextBox.Text
        End If

    End Sub

    ''' <summary>
    ''' Encrypts the typed password with the shared password helper. The result is kept both in
    ''' strEncryptdPassword and on the account, so Authenticate can compare it after LoadRecord.
    ''' </summary>
    Private Sub txtPassword_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPassword.Validated
        Dim objTextBox As System.Windows.Forms.TextBox
        Dim objPassword As CalnoRix.Utilities.CalnoRixPassword

        objTextBox = CType(sender, System.Windows.Forms.TextBox)
        objPassword = New CalnoRix.Utilities.CalnoRixPassword()

        If Me.mobjAccount.Password Is Nothing Then
            Me.mobjAccount = New TradEConnectUC.Account()
        End If

        ' A blank or whitespace-only password leaves strEncryptdPassword at its previous value.
        If Len(Trim(objTextBox.Text)) <> 0 Then
            objPassword.PasswordToEncrypt = objTextBox.Text
            strEncryptdPassword = objPassword.EncryptPassword()
            Me.mobjAccount.Password = strEncryptdPassword
        End If

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Loads the current Windows identity into My.User, so that the later
        ' IsInRole(Administrator) checks decide whether exceptions are also logged locally.
        My.User.InitializeWithWindowsUser()

        ' Both fields must contain non-whitespace text before Authenticate runs. Otherwise the
        ' login-ID message takes priority over the password message, and focus moves to the first
        ' empty field.
        If (Me.txtLoginID.Text.Trim().Length > 0 AndAlso Me.txtPassword.Text.Trim().Length > 0) AndAlso (Not Me.txtLoginID.Text.Equals(Nothing)) AndAlso (Not Me.txtPassword.Text.Equals(Nothing)) Then
            Me.Authenticate()
        Else
            If Me.txtLoginID.Text.Trim().Length = 0 Then
                MessageBox.Show("The Login ID is incorrect.Please retype your Login ID.", "TradEConnect Login", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.txtLoginID.Focus()
            ElseIf Me.txtPassword.Text.Trim().Length = 0 Then
                MessageBox.Show("The Password is incorrect.Please retype your Password.", "TradEConnect Login", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.txtPassword.Focus()
            End If

            Me.Refresh()
        End If

    End Sub

    ''' <summary>
    ''' Looks up the account, checks the password and licence, and applies the session rule. It
    ''' reports the outcome through DialogResult: OK on success, None to keep the dialog open for a
    ''' retry, and Cancel on a blocked session or an error. Some failures end the process outright
    ''' with End.
    ''' </summary>
    Private Sub Authenticate()
        Dim objReport As New CalnoRix.Reports.Reports()

        Me.Cursor = Cursors.WaitCursor
        Me.Refresh()

        Try
            ' The plain-text ID and password are stored in shared globals before validation, so
            ' they are set even when the login later fails.
            pstrUserID = Me.txtLoginID.Text
            pstrPassword = Me.txtPassword.Text

            Me.mobjAccount.UserID = Me.txtLoginID.Text
            ' The plain-text password is placed on the account before LoadRecord. The comparison
            ' at the ElseIf is made against whatever Password value the account holds after
            ' LoadRecord returns.
            Me.mobjAccount.Password = Me.txtPassword.Text
            Me.mobjAccount.LoadRecord()

            ' In Visual Basic, comparing a String to Nothing with = is also True for an empty
            ' string. An empty UserID after LoadRecord is therefore treated as an unknown login
            ' ID.
            If Me.mobjAccount.UserID = Nothing Then
                Dim objException As New CalnoRixException("The Login ID is incorrect.Please retype your Login ID.")
                Me.txtLoginID.Text = ""
                Me.txtLoginID.Focus()
                MessageBox.Show(objException.Message, "TradEConnect Login", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ElseIf Me.mobjAccount.Password = strEncryptdPassword Then
                pstrCRNumber = Me.mobjAccount.CRNumber
                pstrUserID = Me.mobjAccount.UserID
                pstrMailboxID = Me.mobjAccount.MailboxID
                pstrAccountType = Me.mobjAccount.AccountTypeForMenu

                ' A UserID of exactly "ADMIN", after trimming, skips the activation-key check
                ' entirely.
                If Trim(Me.mobjAccount.UserID) = "ADMIN" Then
                    bolIsSerialKeyOK = True
                Else
                    Me.Check_Serial_Key()
                End If

                ' If the stored key is missing, invalid or expired, the user must enter a new one.
                ' Cancelling or failing that entry ends the process immediately via End.
                If bolIsSerialKeyOK = False Then
                    If Not Me.Enter_Serial_Key() Then
                        Me.DialogResult = Windows.Forms.DialogResult.Cancel
                        mbolBackupInstance = True
                        End
                    End If
                End If

                ' CRNumber is copied a second time, here guarded by a DBNull check.
                If Not IsDBNull(Me.mobjAccount.CRNumber) Then
                    pstrCRNumber = Me.mobjAccount.CRNumber
                End If

                ' A non-empty external database path on the account switches the registry reader
                ' to that path for the rest of the session.
                If Len(Me.mobjAccount.DBExtPath) <> 0 Then
                    CalnoRix.Utilities.CalnoRixRegReader.isUsingDBExtPath = True
                    CalnoRix.Utilities.CalnoRixRegReader.DBExtPath = Me.mobjAccount.DBExtPath
                End If

                ' DialogResult is set to OK before the session check. The blocked-session branch
                ' later overwrites it with Cancel.
                Me.DialogResult = Windows.Forms.DialogResult.OK

                ' The single-session rule only applies when the database is not local. A local
                ' database always marks the user as logged in. An account type of ADMIN
                ' (case-insensitive) also bypasses the rule.
                If CalnoRix.Utilities.CalnoRixRegReader.getDatabaseIsLocal = False Then
                    If Trim(UCase(Me.mobjAccount.AccountTypeForMenu)) = "ADMIN" Then
                        Me.mobjAccount.UpdateUserLoginStatus("LoggedIn", Me.mobjAccount.UserID, 1, pstrUserLastLoginHostName, pstrUserLastLoginHostIP, Now)
                    Else
                        ' A missing or 0 login status means no active session, so the user is
                        ' marked logged in. Status values other than Nothing, 0 or 1 fall through
                        ' without any status update.
                        If IsNothing(Me.mobjAccount.UserLoginStatus) Then
                            Me.mobjAccount.UpdateUserLoginStatus("LoggedIn", Me.mobjAccount.UserID, 1, pstrUserLastLoginHostName, pstrUserLastLoginHostIP, Now)
                        Else
                            If Me.mobjAccount.UserLoginStatus = 0 Then
                                Me.mobjAccount.UpdateUserLoginStatus("LoggedIn", Me.mobjAccount.UserID, 1, pstrUserLastLoginHostName, pstrUserLastLoginHostIP, Now)
                            ElseIf Me.mobjAccount.UserLoginStatus = 1 Then
                                ' Computes how long ago the recorded session started. Both times
                                ' are round-tripped through string formatting, so they are
                                ' compared only at the precision that format keeps.
                                Dim objTimeSpan As TimeSpan = Date.Parse(Now.ToString()).Subtract(Date.Parse(Me.mobjAccount.UserLastLoginDateTime.ToString()))

                                ' An existing session that started between 5 and 10 minutes ago,
                                ' inclusive, is taken over. For example, 7 minutes ago is allowed
                                ' from any host, while 3 or 15 minutes ago go on to the host check
                                ' below.
                                If objTimeSpan.TotalMinutes >= 5 And objTimeSpan.TotalMinutes <= 10 Then
                                    Me.mobjAccount.UpdateUserLoginStatus("LoggedIn", Me.mobjAccount.UserID, 1, pstrUserLastLoginHostName, pstrUserLastLoginHostIP, Now)
                                Else
                                    ' Outside that time window, the login is allowed only from the
                                    ' same host IP or host name, or when either stored host value
                                    ' is blank. Any other case is audited and refused with Cancel,
                                    ' keeping the other session intact.
                                    If Trim(Me.mobjAccount.UserLastLoginHostIP) = Trim(pstrUserLastLoginHostIP) Or Trim(Me.mobjAccount.UserLastLoginHostName) = Trim(pstrUserLastLoginHostName) Or Trim(Me.mobjAccount.UserLastLoginHostIP) = "" Or Trim(Me.mobjAccount.UserLastLoginHostName) = "" Then
                                        Me.mobjAccount.UpdateUserLoginStatus("LoggedIn", Me.mobjAccount.UserID, 1, pstrUserLastLoginHostName, pstrUserLastLoginHostIP, Now)
                                    Else
                                        objReport.Write_Audit_Trail(Me.mobjAccount.CRNumber, Me.mobjAccount.UserID, "TradeConnect Login", "System detected that you have already login. Login Failed.")
                                        objReport = Nothing
                                        MessageBox.Show("System detected that you have already logged into an application. " & vbNewLine & vbNewLine & "Please logout from your last session [Last Logon Host: " & Me.mobjAccount.UserLastLoginHostName & "] or Please try again after sometime or Contact your Administrator to reset your session.", "TradEConnect Login", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        mbolBackupInstance = False
                                        Me.DialogResult = Windows.Forms.DialogResult.Cancel
                                        Exit Sub
                                    End If
                                End If
                            End If
                        End If
                    End If
                Else
                    Me.mobjAccount.UpdateUserLoginStatus("LoggedIn", Me.mobjAccount.UserID, 1, pstrUserLastLoginHostName, pstrUserLastLoginHostIP, Now)
                End If

                ' Reached on every successful path. A "Login Successful." audit entry is written,
                ' and the ID is saved only when Remember Me is ticked.
                objReport.Write_Audit_Trail(Me.mobjAccount.CRNumber, Me.mobjAccount.UserID, "TradeConnect Login", "Login Successful.")
                If Me.cbxRememberMe.Checked Then
                    Me.Save_Current_Login_ID(Me.mobjAccount.UserID)
                End If
                ' Exit Sub skips the reset to DialogResult.None below, so OK stays set. The
                ' Finally block still clears objReport.
                Exit Sub

            Else
                ' Wrong-password branch: the attempt is audited, the password box is cleared, and
                ' the count of failures is raised.
                Dim objException As New CalnoRixException("The Password is incorrect.Please retype your Password.")
                objReport.Write_Audit_Trail(Me.mobjAccount.CRNumber, Me.mobjAccount.UserID, "TradeConnect Login", "The Password is incorrect.Please retype your Password.")
                Me.txtPassword.Text = ""
                Me.txtPassword.Focus()
                MessageBox.Show(objException.Message, "TradEConnect Login", MessageBoxButtons.OK, MessageBoxIcon.Error)
                If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                    CalnoRixExceptionEvent.LogNoPrompt(objException)
                End If
                intIncorrectPasswordCount += 1

                ' The third wrong password within this form instance writes two audit entries,
                ' logs the exception, and ends the whole process with End.
                If intIncorrectPasswordCount = 3 Then
                    Me.Cursor = Cursors.Default
                    objReport.Write_Audit_Trail(Me.mobjAccount.CRNumber, Me.mobjAccount.UserID, "TradeConnect Login", "Login Failed." & intIncorrectPasswordCount.ToString)
                    objReport.Write_Audit_Trail(Me.mobjAccount.CRNumber, Me.mobjAccount.UserID, "TradeConnect Login", "Sorry, you have exceeded the maximum number(3) of login attempt.")
                    objReport = Nothing
                    objException = New CalnoRixException("Sorry, you have exceeded the maximum number(3) of login attempt. Application will terminate now.")
                    MessageBox.Show(objException.Message, "TradEConnect Login", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                        CalnoRixExceptionEvent.LogNoPrompt(objException)
                    End If
                    ErrorDatabase.LogException(objException)
                    mbolBackupInstance = True
                    End
                End If
            End If

            ' Reached after an unknown ID or a wrong password. Setting DialogResult to None keeps
            ' the dialog open for another attempt.
            Me.DialogResult = Windows.Forms.DialogResult.None
            Me.Cursor = Cursors.Default
            Me.Refresh()
        Catch objException As Exception
            ' Any exception clears the licence flag and closes the dialog with Cancel after
            ' showing and logging the error.
            bolIsSerialKeyOK = False
            Me.Cursor = Cursors.Default
            MessageBox.Show("TradeConnect Login Error: " & objException.Message, "TradeConnect Login", MessageBoxButtons.OK, MessageBoxIcon.Error)
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRixExceptionEvent.Log(objException)
            End If
            ErrorDatabase.LogException(objException)
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Finally
            objReport = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Validates the account's stored activation key and sets bolIsSerialKeyOK. If no key is
    ''' stored, it first asks for one and saves it. A freshly entered key is accepted without the
    ''' expiry check; a stored key is graded by how many days remain before it expires.
    ''' </summary>
    Private Sub Check_Serial_Key()
        Dim objSerialKey As frmSerialKey
        Dim objCrypto As New CalnoRix.Utilities.CalnoRixCryptoG("TripleDES")
        Dim strKey As String
        Dim ndays As Integer

        Try
            ' A blank stored key opens the key-entry dialog. The entered key is copied to the
            ' account even if the dialog is then cancelled.
            If Len(Me.mobjAccount.SerialKey.Trim) = 0 Then
                objSerialKey = New frmSerialKey()
                objSerialKey.ShowDialog()
                Me.mobjAccount.SerialKey = objSerialKey.SerialKey

                If objSerialKey.DialogResult = Windows.Forms.DialogResult.Cancel Then
                    bolIsSerialKeyOK = False
                    objSerialKey.Dispose()
                    objSerialKey = Nothing
                    Return
                End If

                Dim strTempKey As String = ""
                strTempKey = objCrypto.Decrypt(Me.mobjAccount.SerialKey)

                ' The decrypted key must be longer than 17 characters after trimming. Its first 7
                ' characters must equal characters 6 to 12 of MailboxID; for example, a MailboxID
                ' of "ABCDE1234567XYZ" requires the key text to start with "1234567".
                If Len(strTempKey.Trim) > 17 Then
                    If Mid(strTempKey.Trim, 1, 7) = Mid(Me.mobjAccount.MailboxID, 6, 7) Then
                        Me.mobjAccount.SerialKey = Me.mobjAccount.SerialKey
                        Me.mobjAccount.RegistrationDate = objCrypto.DecryptDate(Me.mobjAccount.SerialKey)
                        ' A matching key stores its registration date, read from the key, and
                        ' persists the account with Update.
                        Me.mobjAccount.Update()

                    Else
                        MessageBox.Show("Invalid Activation Key!.Please check and enter valid Activation Key.", "Activation Key", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        bolIsSerialKeyOK = False
                        Return
                    End If
                Else
                    bolIsSerialKeyOK = False
                    Return
                End If

                objSerialKey.Dispose()
                objSerialKey = Nothing
                bolIsSerialKeyOK = True
                Return
            End If

            ' The stored key's expiry date is published to a shared global, and isExpired returns
            ' the number of days left.
            strKey = objCrypto.Decrypt(Me.mobjAccount.SerialKey)

            pstrLicenceExpiredDate = CStr(objCrypto.GetExpireDate(strKey))

            ndays = objCrypto.isExpired(objCrypto.Decrypt(Me.mobjAccount.SerialKey), #3/4/1700#)

            ' The days left decide the outcome: 0 or fewer means expired and not OK; 1 to 10 shows
            ' a renewal warning; 11 to 20 is accepted silently. In both of those ranges the day
            ' count is published. Anything above 20 clears the published count.
            Select Case ndays
                Case Is <= 0
                    MessageBox.Show("Your License Had Expired, Please Renew your License ASAP.", "Reminder - Activation Key", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    bolIsSerialKeyOK = False

                Case 1 To 10
                    MessageBox.Show("Your License Will Expire In " & CStr(ndays) & " Days. Please Renew Your License Soon.", "Reminder - Activation Renewal", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    bolIsSerialKeyOK = True
                    pstrLicenceExpired = ndays.ToString

                Case 11 To 20
                    pstrLicenceExpired = ndays.ToString
                    bolIsSerialKeyOK = True

                Case Else
                    pstrLicenceExpired = String.Empty
                    bolIsSerialKeyOK = True

            End Select


        Catch ex As Exception
            ' Any decryption or lookup failure marks the licence as not OK and sets DialogResult
            ' to Cancel.
            Me.Cursor = Cursors.Default
            MessageBox.Show("TradEConnect Error - " & ex.Message, "Check Activation Key", MessageBoxButtons.OK, MessageBoxIcon.Error)
            bolIsSerialKeyOK = False
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Finally
            objCrypto = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Asks for a replacement activation key and returns bolIsSerialKeyOK. Authenticate ends the
    ''' process when the result is False. Cancelling the dialog returns False through Exit Function,
    ''' which leaves the Boolean result at its default.
    ''' </summary>
    Private Function Enter_Serial_Key() As Boolean
        Dim objSerialKey As frmSerialKey
        Dim objCrypto As New CalnoRix.Utilities.CalnoRixCryptoG("TripleDES")
        Dim strNewKey As String = ""

        objSerialKey = New frmSerialKey()
        objSerialKey.ShowDialog()
        strNewKey = objSerialKey.SerialKey

        If objSerialKey.DialogResult = DialogResult.Cancel Then
            bolIsSerialKeyOK = False
            objSerialKey.Dispose()
            objSerialKey = Nothing
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Exit Function
        End If

        Dim strTempKey As String = ""

        strTempKey = objCrypto.Decrypt(strNewKey)

        ' The new key must decrypt to more than 17 characters, and Verify_Serial_Key must return
        ' True for it. Only then is the same mailbox-prefix check as in Check_Serial_Key applied.
        If Len(strTempKey.Trim) > 17 Then
            If Not Verify_Serial_Key(strNewKey) Then
                MessageBox.Show("You have Entered Invalid Activation Key! Please check and try again. Application will terminate now.", "Check Activation Key", MessageBoxButtons.OK, MessageBoxIcon.Error)
                bolIsSerialKeyOK = False
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Else
                ' The new key is placed on the account before the prefix check. On a mismatch it
                ' stays on the object, but Update is not called.
                Me.mobjAccount.SerialKey = objSerialKey.SerialKey

                If Mid(strTempKey.Trim, 1, 7) = Mid(Me.mobjAccount.MailboxID, 6, 7) Then
                    Me.mobjAccount.SerialKey = Me.mobjAccount.SerialKey
                    Me.mobjAccount.RegistrationDate = objCrypto.DecryptDate(Me.mobjAccount.SerialKey)
                    Me.mobjAccount.Update()
                    bolIsSerialKeyOK = True
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                Else
                    MessageBox.Show("You have Entered Invalid Activation Key!.Please check and try again.", "Check Activation Key", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    bolIsSerialKeyOK = False
                    Me.DialogResult = Windows.Forms.DialogResult.Cancel
                End If
            End If
        Else
            MessageBox.Show("You have entered Invalid Activation Key!.Please check and try again.", "Check Activation Key", MessageBoxButtons.OK, MessageBoxIcon.Error)
            bolIsSerialKeyOK = False
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End If

        objCrypto = Nothing
        objSerialKey.Dispose()
        objSerialKey = Nothing

        ' DialogResult has been set alongside the flag in every branch above: OK on acceptance,
        ' Cancel otherwise.
        Return bolIsSerialKeyOK
    End Function

    ''' <summary>
    ''' End stops the whole process at once, without running the form's Closing fade.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        End
    End Sub

    ''' <summary>
    ''' Persists the current account object; any failure is shown to the user and logged.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click

        Try
            Me.mobjAccount.Save()
        Catch ex As Exception
            MessageBox.Show("TradEConnect Error at Save Account:" & ex.Message, "Save Account", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Cursor = Cursors.Default
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRixExceptionEvent.Log(ex)
            End If
            ErrorDatabase.LogException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Opens the error-report dialog modally. Failures are logged to the error database, and
    ''' locally as well for Windows administrators.
    ''' </summary>
    Private Sub mnuReportError_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim objErrorForm As frmReportErrors

        Try

            objErrorForm = New frmReportErrors()
            objErrorForm.ShowDialog()

        Catch objException As Exception
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRixExceptionEvent.Log(objException)
            End If
            ErrorDatabase.LogException(objException)
        Finally
            objErrorForm = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Each tick moves Opacity one step toward 1 or 0, and the timer stops at the limit. The step
    ''' is (1000 / Interval) / 100; for example, an Interval of 50 gives 0.2 per tick, so a full
    ''' fade takes 5 ticks.
    ''' </summary>
    Private Sub fadeTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles fadeTimer.Tick

        If bolIsShowing = True Then
            Dim fadeStep As Double = (1000 / fadeTimer.Interval) / 100

            If Me.Opacity + fadeStep >= 1 Then
                Me.Opacity = 1
                Me.fadeTimer.Stop()
            Else
                Me.Opacity += fadeStep
            End If
        Else
            Dim fadeStep As Double = (1000 / fadeTimer.Interval) / 100

            If Me.Opacity - fadeStep <= 0 Then
                Me.Opacity = 0
                Me.fadeTimer.Stop()
            Else
                Me.Opacity -= fadeStep
            End If
        End If

    End Sub

    ''' <summary>
    ''' Writes the encrypted login ID to the remembered-login file. The file is created when missing
    ''' and overwritten only when the stored ID differs. Exceptions are swallowed, and only the
    ''' cursor is reset.
    ''' </summary>
    Private Sub Save_Current_Login_ID(ByVal strUserID As String)
        Dim bolIsUserNameChanged As Boolean = False

        Try
            Dim strEncryptedUserID As String
            ' If the file is missing or unreadable, Read_Current_Login_ID returns an empty ID, so
            ' any real ID counts as changed.
            If Me.Read_Current_Login_ID() <> strUserID Then
                bolIsUserNameChanged = True
            End If

            strEncryptedUserID = Me.Encrypt(strUserID)

            If System.IO.File.Exists(Me.strLastLogonUserFile) = False Then
                Dim objFileStream As New System.IO.FileStream(strLastLogonUserFile, FileMode.Create, FileAccess.Write)
                Dim objByte As [Char]
                Dim objCharArray As Char()

                objCharArray = strEncryptedUserID.ToCharArray()
                ' Encrypt returns Base64 text, which is pure ASCII, so each character fits in one
                ' byte via Asc.
                For Each objByte In objCharArray
                    objFileStream.WriteByte(CByte(Asc(objByte)))
                Next

                objFileStream.Close()

            Else
                ' When the ID is unchanged, the existing file is left untouched.
                If bolIsUserNameChanged = True Then
                    Dim objFileStream As New System.IO.FileStream(strLastLogonUserFile, FileMode.Create, FileAccess.Write)
                    Dim objByte As [Char]
                    Dim objCharArray As Char()

                    objCharArray = strEncryptedUserID.ToCharArray()
                    For Each objByte In objCharArray
                        objFileStream.WriteByte(CByte(Asc(objByte)))
                    Next

                    objFileStream.Close()
                End If
            End If

        Catch objException As Exception
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Reads the file byte by byte into a string and decrypts it. A missing file or a decryption
    ''' failure is swallowed, and the function returns an empty string.
    ''' </summary>
    Private Function Read_Current_Login_ID() As String
        Dim strUserID As String = ""

        Try
            Dim objFileStream As New System.IO.FileStream(strLastLogonUserFile, FileMode.Open, FileAccess.Read)
            Dim intByte As Integer
            Dim strEncryptedUserID As String = ""

            intByte = objFileStream.ReadByte()
            ' ReadByte returns -1 at end of file. Each other value becomes one character,
            ' mirroring the byte-per-character write in Save_Current_Login_ID.
            Do Until intByte = -1
                strEncryptedUserID += Chr(intByte)
                intByte = objFileStream.ReadByte()
            Loop

            objFileStream.Close()

            strUserID = Me.Decrypt(strEncryptedUserID)

        Catch objException As Exception
            Me.Cursor = Cursors.Default
        End Try

        Return strUserID

    End Function


    ''' <summary>
    ''' Encrypts ASCII text with TripleDES, using the MD5 hash of Key (16 bytes) as the key and
    ''' IVector as the IV, under .NET's default CBC mode and PKCS7 padding. The ciphertext is
    ''' returned as Base64.
    ''' </summary>
    Private Function Encrypt(ByVal inputString As String) As String
        Dim bteInputString() As Byte
        Dim objSymmetricAlgorithm As SymmetricAlgorithm
        Dim objEncrypter As ICryptoTransform
        Dim objMD5CryptProvider As MD5CryptoServiceProvider
        Dim bteEncryptedString() As Byte
        Dim strEncryptedString As String

        ' ASCII encoding turns any non-ASCII character into "?", so such IDs do not round-trip
        ' exactly.
        bteInputString = System.Text.Encoding.ASCII.GetBytes(inputString)

        objSymmetricAlgorithm = New TripleDESCryptoServiceProvider()
        objMD5CryptProvider = New MD5CryptoServiceProvider()
        objSymmetricAlgorithm.Key = objMD5CryptProvider.ComputeHash(System.Text.Encoding.ASCII.GetBytes(Key))
        objSymmetricAlgorithm.IV = Me.IVector

        objEncrypter = objSymmetricAlgorithm.CreateEncryptor()
        bteEncryptedString = objEncrypter.TransformFinalBlock(bteInputString, 0, bteInputString.Length)
        strEncryptedString = Convert.ToBase64String(bteEncryptedString)

        bteInputString = Nothing
        objSymmetricAlgorithm = Nothing
        objMD5CryptProvider = Nothing

        Return (strEncryptedString)

    End Function


    ''' <summary>
    ''' Reverses Encrypt with the same key derivation and IV. Invalid Base64 or a padding mismatch
    ''' throws, and callers such as Read_Current_Login_ID catch it.
    ''' </summary>
    Private Function Decrypt(ByVal inputString As String) As String
        Dim bteEncryptdString() As Byte
        Dim objSymmetricAlgorithm As SymmetricAlgorithm
        Dim objDecrypter As ICryptoTransform
        Dim objMD5CryptProvider As MD5CryptoServiceProvider
        Dim bteDecrypedString() As Byte
        Dim strDecryptdString As String

        bteEncryptdString = Convert.FromBase64String(inputString)

        objSymmetricAlgorithm = New TripleDESCryptoServiceProvider()
        objMD5CryptProvider = New MD5CryptoServiceProvider()
        objSymmetricAlgorithm.Key = objMD5CryptProvider.ComputeHash(System.Text.Encoding.ASCII.GetBytes(Key))
        objSymmetricAlgorithm.IV = Me.IVector

        objDecrypter = objSymmetricAlgorithm.CreateDecryptor()
        bteDecrypedString = objDecrypter.TransformFinalBlock(bteEncryptdString, 0, bteEncryptdString.Length)
        strDecryptdString = System.Text.Encoding.ASCII.GetString(bteDecrypedString)

        bteEncryptdString = Nothing
        objSymmetricAlgorithm = Nothing
        objMD5CryptProvider = Nothing

        Return (strDecryptdString)

    End Function

    ''' <summary>
    ''' Unticking Remember Me deletes the remembered-login file at once. Ticking it writes nothing
    ''' until a successful login calls Save_Current_Login_ID.
    ''' </summary>
    Private Sub cbxRememberMe_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxRememberMe.Click

        If Not Me.cbxRememberMe.Checked Then
            If System.IO.File.Exists(strLastLogonUserFile) = True Then
                System.IO.File.Delete(strLastLogonUserFile)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Compares the decrypted new key with the decrypted stored key. It returns True only when the
    ''' new key is non-blank and its decrypted text differs from the stored key's.
    ''' </summary>
    Private Function Verify_Serial_Key(ByVal objNewSerialKey As String) As Boolean
        Dim bolKeysame As Boolean
        Dim objCrypto As New CalnoRix.Utilities.CalnoRixCryptoG("TripleDES")
        bolKeysame = False

        Try
            ' A blank or whitespace-only new key skips the comparison and returns False.
            If Len(objNewSerialKey.Trim) <> 0 Then
                Dim strKeyInStr As String = ""
                Dim strNewKeyInStr As String = ""

                strKeyInStr = objCrypto.Decrypt(Me.mobjAccount.SerialKey)
                strNewKeyInStr = objCrypto.Decrypt(objNewSerialKey)

                ' CompareTo returns 0 for identical text, which yields False. Any difference
                ' yields True.
                If strKeyInStr.CompareTo(strNewKeyInStr) = 0 Then
                    bolKeysame = False
                Else
                    bolKeysame = True
                End If
            End If

            Return bolKeysame

        Catch ex As Exception
            ' If decryption throws, the flag is cleared and DialogResult is set to Cancel. The
            ' function then ends without a Return, so it yields the Boolean default, False.
            Me.Cursor = Cursors.Default
            MessageBox.Show("TradEConnect Error - " & ex.Message, "Verify Activation Key", MessageBoxButtons.OK, MessageBoxIcon.Error)
            bolIsSerialKeyOK = False
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Finally
            objCrypto = Nothing
        End Try

    End Function

End Class
