Imports System.Reflection
Imports System.Windows.Forms
Imports CalnoRix.Utilities
Imports TradEConnectDC

''' <summary>
''' frmLogin's rules and frmMain's main menu, purges and deletion by date. Dialogs the code opens are answered by a timer:
''' a message box is closed, the activation-key dialog gets a key and OK.
''' </summary>
Public Class ShellTests
    Private Const FLAGS As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    Public Sub New()
        DBHelper.EnsureDatabase()
    End Sub

    ''' <summary>
    ''' Invokes a non-public instance method by name and passes args straight through. Lookup is by
    ''' name alone, so the method must have no overloads; otherwise GetMethod throws
    ''' AmbiguousMatchException.
    ''' </summary>
    Private Shared Function CallPrivate(ByVal obj As Object, ByVal strMethod As String, ByVal ParamArray args() As Object) As Object
        Return obj.GetType().GetMethod(strMethod, FLAGS).Invoke(obj, args)
    End Function

    ''' <summary>
    ''' Reads a non-public instance member by name, trying a property first and falling back to a
    ''' field. A member declared WithEvents is reached as a property, a plain one as a field. If
    ''' neither exists, GetField returns Nothing and GetValue fails.
    ''' </summary>
    Private Shared Function Member(ByVal obj As Object, ByVal strName As String) As Object
        Dim objProperty As PropertyInfo = obj.GetType().GetProperty(strName, FLAGS)
        If objProperty IsNot Nothing Then Return objProperty.GetValue(obj)
        Return obj.GetType().GetField(strName, FLAGS).GetValue(obj)
    End Function

    ''' <summary>The user at the dialogs the login opens: types a key into the activation-key dialog and presses OK, closes the others.</summary>
    Private Class KeyAnswer
        Inherits DialogAnswer

        ''' <summary>
        ''' Counts the activation-key dialogs met while this answerer is alive; AnsweringDialogs
        ''' returns it.
        ''' </summary>
        Public KeyDialogs As Integer

        ''' <summary>
        ''' A key dialog gets a fixed key and its AcceptButton clicked, so the flow that opened it
        ''' carries on. Any other form goes to the base answer, which closes it.
        ''' </summary>
        Protected Overrides Sub Answer(ByVal frmOpen As Form)
            If TypeOf frmOpen Is frmSerialKey Then
                KeyDialogs += 1
                CType(frmOpen, frmSerialKey).SerialKey = "ABCDE-FGHIJ-KLMNO-PQRST-UVWXY"
                CType(frmOpen.AcceptButton, Button).PerformClick()
            Else
                MyBase.Answer(frmOpen)
            End If
        End Sub
    End Class

    ''' <summary>Runs a private method of the form while KeyAnswer answers its dialogs; returns how many activation-key dialogs it met.</summary>
    Private Shared Function AnsweringDialogs(ByVal frm As Form, ByVal strMethod As String) As Integer
        ' The answerer exists only for the duration of the call, so it answers just the dialogs
        ' this private method opens. KeyDialogs is read before disposal.
        Using objAnswer As New KeyAnswer
            CallPrivate(frm, strMethod)
            Return objAnswer.KeyDialogs
        End Using
    End Function

    Private Shared Function AuditCount(ByVal strColumn As String, ByVal strValue As String, ByVal strModule As String) As Integer
        ' The column name is concatenated into the SQL, so only the fixed names these tests pass
        ' go there. The value and module are bound as @p0 and @p1.
        Return CInt(DBHelper.ExecuteScalar("SELECT COUNT(*) FROM ttec_audit_trail WHERE " & strColumn & " = @p0 AND Module_Name = @p1", strValue, strModule))
    End Function

    Private Shared Sub TypeLogin(ByVal frm As frmLogin, ByVal strUserID As String, ByVal strPassword As String)
        CType(Member(frm, "txtLoginID"), TextBox).Text = strUserID
        CType(Member(frm, "txtPassword"), TextBox).Text = strPassword
        ' Setting Text in code fires no validation, so the password box's Validated handler is run
        ' directly, with the box as sender.
        CallPrivate(frm, "txtPassword_Validated", Member(frm, "txtPassword"), EventArgs.Empty)
    End Sub

    <Fact>
    Public Sub LoginRefusesAWrongPasswordThenLetsTheAdministratorIn()
        ' One form serves all three attempts so intIncorrectPasswordCount accumulates: 1 after the
        ' first wrong password, 2 after the second.
        Using frm As New frmLogin
            Dim intBefore As Integer = AuditCount("UserID", "ADMIN", "TradeConnect Login")
            TypeLogin(frm, "ADMIN", "wrong")
            AnsweringDialogs(frm, "Authenticate")
            ' A refusal leaves DialogResult at None, so the login box would stay open.
            Assert.Equal(DialogResult.None, frm.DialogResult)
            Assert.Equal(1, Member(frm, "intIncorrectPasswordCount"))
            ' Each refused attempt adds one audit row under ADMIN and the login module.
            Assert.Equal(intBefore + 1, AuditCount("UserID", "ADMIN", "TradeConnect Login"))
            ' In a terminal-server session the password is checked all the same.
            AppPublicVariables.pbolIsTS = True
            Try
                TypeLogin(frm, "ADMIN", "wrong")
                AnsweringDialogs(frm, "Authenticate")
            Finally
                ' Finally resets the shared flag even if Authenticate throws, so later tests do
                ' not run as terminal-server sessions.
                AppPublicVariables.pbolIsTS = False
            End Try
            Assert.Equal(DialogResult.None, frm.DialogResult)
            Assert.Equal(2, Member(frm, "intIncorrectPasswordCount"))

            TypeLogin(frm, "ADMIN", "ADMIN")
            ' With the right password no activation-key dialog appears (0 met), the result is OK,
            ' and the account type is set globally.
            Assert.Equal(0, AnsweringDialogs(frm, "Authenticate"))
            Assert.Equal(DialogResult.OK, frm.DialogResult)
            Assert.Equal("ADMIN", frm.LoginAccount.UserID)
            Assert.Equal("Admin", AppPublicVariables.pstrAccountType)
        End Using
    End Sub

    <Fact>
    Public Sub AnotherUserWithNoKeyIsStoppedAtTheActivationKeyDialog()
        ' A fresh ID ("K" plus 12 upper-case hex digits) keeps this row apart from rows left by
        ' earlier runs in the shared database.
        Dim strUserID As String = "K" & Guid.NewGuid().ToString("N").Substring(0, 12).ToUpper()
        ' A user other than ADMIN, with an empty Password and an empty Serial_Key.
        DBHelper.ExecuteNonQuery("INSERT INTO ttec_account (User_ID, Password, Role, Account_Type_For_Menu, Mailbox_ID, CR_Number, Serial_Key) " & _
                                 "VALUES (@p0, '', 'USR', 'GEN1', @p1, 'CR1', '')", strUserID, "TN" & strUserID)
        Using frm As New frmLogin
            frm.LoginAccount.UserID = strUserID
            frm.LoginAccount.LoadRecord()
            ' Exactly one key dialog is met, and the fixed key typed into it is not accepted.
            Assert.Equal(1, AnsweringDialogs(frm, "Check_Serial_Key"))
            Assert.False(Member(frm, "bolIsSerialKeyOK"))
        End Using
        ' Serial_Key is still empty afterwards, so the key typed into the dialog was not stored.
        Assert.Equal("", DBHelper.ExecuteScalar("SELECT Serial_Key FROM ttec_account WHERE User_ID = @p0", strUserID).ToString)
    End Sub

    ''' <summary>The menu item with this caption, searched through the submenus.</summary>
    Private Shared Function MenuItemOf(ByVal objItems As Menu.MenuItemCollection, ByVal strCaption As String) As MenuItem
        ' Depth-first: an item's own caption is tested before its submenus, and the first match in
        ' menu order wins. Returns Nothing when no item matches.
        For Each mnuItem As MenuItem In objItems
            If mnuItem.Text = strCaption Then Return mnuItem
            Dim mnuFound As MenuItem = MenuItemOf(mnuItem.MenuItems, strCaption)
            If mnuFound IsNot Nothing Then Return mnuFound
        Next
        Return Nothing
    End Function

    <Fact>
    Public Sub EverySeededMenuItemIsRoutedAndACodeTableItemOpensItsPanel()
        Dim objMethod As MethodInfo = GetType(frmMain).GetMethod("mnuTradEConnect_Click", FLAGS)
        ' Rather than clicking every item, reads the click handler's method body and collects the
        ' strings it refers to.
        Dim bytIL() As Byte = objMethod.GetMethodBody().GetILAsByteArray()
        Dim lstRouted As New List(Of String)
        ' At each offset a pattern of one byte at i and one at i+4 marks a four-byte token in
        ' between, which is read as an Int32 at i+1 and resolved to its string. The bound Length-5
        ' keeps i+4 inside the array.
        For intIndex As Integer = 0 To bytIL.Length - 5
            If bytIL(intIndex) = &H72 AndAlso bytIL(intIndex + 4) = &H70 Then lstRouted.Add(objMethod.Module.ResolveString(BitConverter.ToInt32(bytIL, intIndex + 1)))
        Next
        ' Leaves are the admin's menu rows that no other row of the same account type names as its
        ' parent through menu_under_id.
        Dim dtLeaves As DataTable = DBHelper.GetDataTable("SELECT menu_caption FROM ttec_menu m WHERE Account_Type = 'Admin' AND NOT EXISTS " & _
                                                          "(SELECT 1 FROM ttec_menu c WHERE c.Account_Type = m.Account_Type AND c.menu_under_id = m.menu_id)")
        ' Guards against an empty or unseeded menu table letting the loop below pass vacuously.
        Assert.True(dtLeaves.Rows.Count > 80)
        For Each drLeaf As DataRow In dtLeaves.Rows
            ' Each leaf caption must be among the handler's strings, meaning the handler has a
            ' branch for it.
            Assert.Contains(drLeaf("menu_caption").ToString, lstRouted)
        Next

        ' The administrator's menu as frmMain builds it from the database; Country Code opens its panel.
        Dim strUserID As String = "M" & Guid.NewGuid().ToString("N").Substring(0, 12)
        AppPublicVariables.pstrAccountType = "Admin"
        Using frm As New frmMain
            ' The audit row is keyed on the status-bar user ID, and is counted after the form is
            ' disposed.
            CType(Member(frm, "sbarPanUserID"), ToolStripLabel).Text = strUserID
            CallPrivate(frm, "LoadMenus")
            Dim mnuCountry As MenuItem = MenuItemOf(frm.Menu.MenuItems, "Country Code")
            Assert.True(mnuCountry.Enabled)
            mnuCountry.PerformClick()
            Assert.Equal(DockStyle.Fill, CType(Member(frm, "PnlCountry1"), Control).Dock)
        End Using
        Assert.Equal(1, AuditCount("UserID", strUserID, "Country"))
    End Sub

    ''' <summary>The user at the dialogs a job opens: notes each one's title, and closes it.</summary>
    Private Class TitleAnswer
        Inherits DialogAnswer

        ''' <summary>
        ''' Dialog titles, in the order the dialogs opened.
        ''' </summary>
        Public Titles As New List(Of String)

        Protected Overrides Sub Answer(ByVal frmOpen As Form)
            Titles.Add(frmOpen.Text)
            MyBase.Answer(frmOpen)
        End Sub
    End Class

    <Fact>
    Public Sub ANewDeclarationFromTheMenuTellsAUserWithNoSequenceRangeWhyItDoesNotOpen()
        AppPublicVariables.pstrAccountType = "Admin"
        Using frm As New frmMain, objAnswer As New TitleAnswer
            ' The logged-in account has no sequence number range.
            frm.GetType().GetField("mobjAccount", FLAGS).SetValue(frm, New TradEConnectUC.Account("NORANGE"))
            CallPrivate(frm, "LoadMenus")
            MenuItemOf(frm.Menu.MenuItems, "&IPTDEC - In Payment Declaration").PerformClick()
            ' The dialog that explains the refusal is titled IPTDEC. Closing it lets PerformClick
            ' return.
            Assert.Contains("IPTDEC", objAnswer.Titles)
        End Using
    End Sub

    ''' <summary>
    ''' Set by the handler below when the form raises EventLogCleared; each test gets a fresh
    ''' instance.
    ''' </summary>
    Private mbolEventLogCleared As Boolean

    Private Sub EventLogCleared(ByVal sender As Object, ByVal e As EventArgs)
        mbolEventLogCleared = True
    End Sub

    <Fact>
    Public Sub PurgesDeleteTheLogFilesAndTheAuditTrailAndLeaveTheirRows()
        Dim strUserID As String = "P" & Guid.NewGuid().ToString("N").Substring(0, 12)
        Dim strErrorFile As String = CalnoRixRegReader.getSystemDirectory() & "TradEConnectErrors.xml"
        ' Logs one exception and writes a stub error file, so both files exist and their deletion
        ' can be observed.
        CalnoRixExceptionEvent.LogNoPrompt(New CalnoRixException("logged"))
        File.WriteAllText(strErrorFile, "<Errors/>")
        Using frm As New frmMain
            CType(Member(frm, "sbarPanUserID"), ToolStripLabel).Text = strUserID
            AddHandler frm.EventLogCleared, AddressOf EventLogCleared
            CallPrivate(frm, "PurgeEventLogFiles")
            Assert.True(mbolEventLogCleared)
            Assert.False(File.Exists(CalnoRixRegReader.getSystemDirectory() & CalnoRixExceptionEvent.EVENTLOGFILENAME))
            Assert.False(File.Exists(strErrorFile))
            Assert.Equal(1, AuditCount("UserID", strUserID, "Purge EventLog File"))

            ' PurgeAuditTrail returns a row count, at least 1 here because the purge above already
            ' logged a row.
            Assert.True(CallPrivate(frm, "PurgeAuditTrail") >= 1)
        End Using
        ' Afterwards the whole trail holds only the audit-trail purge's own row, written after the
        ' deletion.
        Dim dtTrail As DataTable = DBHelper.GetDataTable("SELECT UserID, Module_Name FROM ttec_audit_trail")
        Assert.Equal(1, dtTrail.Rows.Count)
        Assert.Equal(strUserID, dtTrail.Rows(0)("UserID"))
        Assert.Equal("Purge AuditTrailLog File", dtTrail.Rows(0)("Module_Name"))
    End Sub

    <Fact>
    Public Sub DeletionByDateDeletesOnlyTheCompanysOlderDeclarations()
        ' A unique CR per run. The second company's CR is this one plus "X", so the later LIKE
        ' strCR & "%" sees both companies.
        Dim strCR As String = "D" & Guid.NewGuid().ToString("N").Substring(0, 12)
        ' Three jobs: OLD (2019) and NEW (2021) for this company, and OLD (2019) for the X
        ' company. Each goes into both tables; only the message table carries the date.
        For Each objRow As Object() In New Object() {New Object() {"OLD", strCR, #1/5/2019#}, New Object() {"NEW", strCR, #1/5/2021#}, New Object() {"OLD", strCR & "X", #1/5/2019#}}
            DBHelper.ExecuteNonQuery("INSERT INTO ttec_ted_trade_net_message (Job_Number, CR_Number, User_ID, Date_Created) VALUES (@p0, @p1, 'U1', @p2)", objRow)
            DBHelper.ExecuteNonQuery("INSERT INTO ttec_ted_header (Job_Number, CR_Number, User_ID) VALUES (@p0, @p1, 'U1')", objRow(0), objRow(1))
        Next
        Using frm As New frmMain
            CType(Member(frm, "sbarPanCRNumber"), ToolStripLabel).Text = strCR
            ' With a cut-off of 1 Jan 2020, only this company's OLD job (5 Jan 2019) qualifies, so
            ' 1 is returned. NEW is later, and the other OLD belongs to another CR.
            Assert.Equal(1, CallPrivate(frm, "DeleteDeclarationsByDate", #1/1/2020#))
        End Using
        For Each strTable As String In New String() {"ttec_ted_trade_net_message", "ttec_ted_header"}
            ' Keys join Job_Number and CR_Number with SQLite's ||, and sorting puts NEW+CR before
            ' OLD+CR+X.
            Dim dtLeft As DataTable = DBHelper.GetDataTable("SELECT Job_Number || CR_Number AS k FROM " & strTable & " WHERE CR_Number LIKE @p0 ORDER BY k", strCR & "%")
            Assert.Equal(2, dtLeft.Rows.Count)
            Assert.Equal(New String() {"NEW" & strCR, "OLD" & strCR & "X"}, {dtLeft.Rows(0)("k").ToString, dtLeft.Rows(1)("k").ToString})
        Next
        ' The deletion's audit row is keyed by CR number rather than user ID.
        Assert.Equal(1, AuditCount("CRNumber", strCR, "Deletion By Date"))
    End Sub

    ''' <summary>The user at User Profile's edit form: types a new user ID and a lower-case password, and saves once.</summary>
    Private Class NewAccountAnswer
        Inherits DialogAnswer

        Public UserID As String = "L" & Guid.NewGuid().ToString("N").Substring(0, 12).ToUpper()
        ''' <summary>
        ''' Only the first account form is filled and saved; any later one, and every other dialog,
        ''' goes to the base answer.
        ''' </summary>
        Private mbolSaved As Boolean

        Protected Overrides Sub Answer(ByVal frmOpen As Form)
            If TypeOf frmOpen Is TradEConnectUC.Account.frmAccount AndAlso Not mbolSaved Then
                mbolSaved = True
                ' Controls are found by name through all nested containers, and the first match is
                ' used.
                frmOpen.Controls.Find("txtUserID", True)(0).Text = UserID
                frmOpen.Controls.Find("txtPassword", True)(0).Text = "secret1"
                CType(frmOpen.Controls.Find("btnSave", True)(0), Button).PerformClick()
            Else
                MyBase.Answer(frmOpen)
            End If
        End Sub
    End Class

    <Fact>
    Public Sub AccountAddedInUserProfileLogsInWithItsLowerCasePasswordUpToTheActivationKey()
        Dim strUserID As String
        Using pnlPanel As New pnlAccount, objAnswer As New NewAccountAnswer
            strUserID = objAnswer.UserID
            pnlPanel.LoadTitle()
            pnlPanel.LoadList()
            ' Add opens the account form that NewAccountAnswer fills and saves.
            CType(pnlPanel.Controls.Find("btnAdd", True)(0), Button).PerformClick()
        End Using
        Using frm As New frmLogin
            ' The login box upper-cases the keys typed (CharacterCasing); under Mono a Text set in code keeps its case.
            TypeLogin(frm, strUserID, "SECRET1")
            frm.LoginAccount.UserID = strUserID
            frm.LoginAccount.LoadRecord()
            ' The stored password read back by LoadRecord equals the encryption the login computed
            ' from the typed password.
            Assert.Equal(Member(frm, "strEncryptdPassword"), frm.LoginAccount.Password)
            ' The password is accepted, yet one key dialog still appears and bolIsSerialKeyOK
            ' stays False.
            Assert.Equal(1, AnsweringDialogs(frm, "Check_Serial_Key"))
            Assert.False(Member(frm, "bolIsSerialKeyOK"))
        End Using
    End Sub
End Class
