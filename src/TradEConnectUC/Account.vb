Imports CalnoRix.Utilities
Imports TradEConnectDC

Namespace Global.TradEConnectUC

    ''' <summary>
    ''' A user of the program: one row of ttec_account, keyed by UserID. The maintenance members (ObjectChanged,
    ''' ToString, frmAccount) are in Account.Maintenance.vb.
    ''' </summary>
    Partial Public Class Account
        Private Const SELECT_SQL As String = "SELECT * FROM ttec_account"

        Public Property UserID As String
        Public Property Password As String
        Public Property Name1 As String = ""
        Public Property Name2 As String = ""
        Public Property Name3 As String = ""
        Public Property Address1 As String = ""
        Public Property Address2 As String = ""
        Public Property TelephoneNumber As String = ""
        Public Property FaxNumber As String = ""
        Public Property Email As String = ""
        Public Property PasswordChangeDate As Date = CalnoRixConstant.MinDate
        Public Property Role As String = ""
        Public Property AccountTypeForMenu As String = ""
        Public Property Department As String = ""
        Public Property Nationality As String = ""
        Public Property ICNumber As String = ""
        Public Property MailboxID As String = ""
        Public Property MailboxTypeForSequence As String = ""
        Public Property RegistrationDate As Date = CalnoRixConstant.MinDate
        Public Property CRNumber As String = ""
        Public Property SerialKey As String = ""
        Public Property DBExtPath As String = ""
        Public Property UserLoginStatus As Integer
        Public Property UserLastLoginDateTime As Date = CalnoRixConstant.MinDate
        Public Property UserLastLoginHostName As String = ""
        Public Property UserLastLoginHostIP As String = ""

        Public Sub New()
        End Sub

        Public Sub New(ByVal strUserID As String)
            UserID = strUserID
        End Sub

        ''' <summary>Loads the row of UserID. When there is none, UserID becomes Nothing and the rest is cleared.</summary>
        Public Sub LoadRecord()
            Dim dtAccount As DataTable = DBHelper.GetDataTable(SELECT_SQL & " WHERE User_ID = @p0", Trim(UserID))
            If dtAccount.Rows.Count = 0 Then
                FillFromRow(Nothing)
            Else
                FillFromRow(dtAccount.Rows(0))
            End If
        End Sub

        Friend Sub FillFromRow(ByVal drAccount As DataRow)
            If drAccount Is Nothing Then
                UserID = Nothing
            Else
                UserID = CStr(drAccount("User_ID"))
            End If
            Password = TextOf(drAccount, "Password")
            Name1 = TextOf(drAccount, "Name_1")
            Name2 = TextOf(drAccount, "Name_2")
            Name3 = TextOf(drAccount, "Name_3")
            Address1 = TextOf(drAccount, "Address_1")
            Address2 = TextOf(drAccount, "Address_2")
            TelephoneNumber = TextOf(drAccount, "Telephone_Number")
            FaxNumber = TextOf(drAccount, "Fax_Number")
            Email = TextOf(drAccount, "Email")
            PasswordChangeDate = DateOf(drAccount, "Password_Change_Date")
            Role = TextOf(drAccount, "Role")
            AccountTypeForMenu = TextOf(drAccount, "Account_Type_For_Menu")
            Department = TextOf(drAccount, "Department")
            Nationality = TextOf(drAccount, "Nationality")
            ICNumber = TextOf(drAccount, "IC_Number")
            MailboxID = TextOf(drAccount, "Mailbox_ID")
            MailboxTypeForSequence = TextOf(drAccount, "Mailbox_Type_For_Sequence")
            RegistrationDate = DateOf(drAccount, "Registration_Date")
            CRNumber = TextOf(drAccount, "CR_Number")
            SerialKey = TextOf(drAccount, "Serial_Key")
            DBExtPath = TextOf(drAccount, "DB_Ext_Path")
            If drAccount Is Nothing OrElse IsDBNull(drAccount("User_Login_Status")) Then
                UserLoginStatus = 0
            Else
                UserLoginStatus = CInt(drAccount("User_Login_Status"))
            End If
            UserLastLoginDateTime = DateOf(drAccount, "User_Last_Login_DateTime")
            UserLastLoginHostName = TextOf(drAccount, "User_Last_Login_HostName")
            UserLastLoginHostIP = TextOf(drAccount, "User_Last_Login_HostIP")
        End Sub

        Private Shared Function TextOf(ByVal drRow As DataRow, ByVal strColumn As String) As String
            If drRow Is Nothing OrElse IsDBNull(drRow(strColumn)) Then Return ""
            Return CStr(drRow(strColumn))
        End Function

        Private Shared Function DateOf(ByVal drRow As DataRow, ByVal strColumn As String) As Date
            If drRow Is Nothing OrElse IsDBNull(drRow(strColumn)) Then Return CalnoRixConstant.MinDate
            Return CDate(drRow(strColumn))
        End Function

        ''' <summary>The stored date of a blank date (MinDate) is NULL.</summary>
        Private Shared Function DBDate(ByVal dteValue As Date) As Object
            If dteValue = CalnoRixConstant.MinDate Then Return Nothing
            Return dteValue
        End Function

        Private Function Values() As Object()
            Return New Object() {UserID, Password, Name1, Name2, Name3, Address1, Address2, TelephoneNumber, FaxNumber,
                Email, DBDate(PasswordChangeDate), Role, AccountTypeForMenu, Department, Nationality, ICNumber, MailboxID,
                MailboxTypeForSequence, DBDate(RegistrationDate), CRNumber, SerialKey, DBExtPath, Now}
        End Function

        Public Sub Save()
            DBHelper.ExecuteNonQuery("INSERT INTO ttec_account (User_ID, Password, Name_1, Name_2, Name_3, Address_1, " &
                "Address_2, Telephone_Number, Fax_Number, Email, Password_Change_Date, Role, Account_Type_For_Menu, " &
                "Department, Nationality, IC_Number, Mailbox_ID, Mailbox_Type_For_Sequence, Registration_Date, CR_Number, " &
                "Serial_Key, DB_Ext_Path, Time_Stamp, User_Login_Status) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, " &
                "@p8, @p9, @p10, @p11, @p12, @p13, @p14, @p15, @p16, @p17, @p18, @p19, @p20, @p21, @p22, 0)", Values())
        End Sub

        Public Sub Update()
            DBHelper.ExecuteNonQuery("UPDATE ttec_account SET Password = @p1, Name_1 = @p2, Name_2 = @p3, Name_3 = @p4, " &
                "Address_1 = @p5, Address_2 = @p6, Telephone_Number = @p7, Fax_Number = @p8, Email = @p9, " &
                "Password_Change_Date = @p10, Role = @p11, Account_Type_For_Menu = @p12, Department = @p13, " &
                "Nationality = @p14, IC_Number = @p15, Mailbox_ID = @p16, Mailbox_Type_For_Sequence = @p17, " &
                "Registration_Date = @p18, CR_Number = @p19, Serial_Key = @p20, DB_Ext_Path = @p21, Time_Stamp = @p22 " &
                "WHERE User_ID = @p0", Values())
        End Sub

        Public Sub Delete()
            DBHelper.ExecuteNonQuery("DELETE FROM ttec_account WHERE User_ID = @p0", UserID)
        End Sub

        ''' <summary>Stores the already encrypted password of a user and stamps the password change date.</summary>
        Public Sub ChangePassword(ByVal strUserID As String, ByVal strEncryptedPassword As String)
            DBHelper.ExecuteNonQuery("UPDATE ttec_account SET Password = @p0, Password_Change_Date = @p1, Time_Stamp = @p1 " &
                "WHERE User_ID = @p2", strEncryptedPassword, Now, strUserID)
            If strUserID = UserID Then
                Password = strEncryptedPassword
                PasswordChangeDate = Now
            End If
        End Sub

        ''' <summary>
        ''' Records a login ("LoggedIn": status, time, host name and IP of the login) or a logout ("LoggedOut": status
        ''' and logout time) of a user.
        ''' </summary>
        Public Sub UpdateUserLoginStatus(ByVal strStatus As String, ByVal strUserID As String, ByVal intLoginStatus As Integer,
                                         ByVal strHostName As String, ByVal strHostIP As String, ByVal dteDateTime As Date)
            If strStatus = "LoggedOut" Then
                DBHelper.ExecuteNonQuery("UPDATE ttec_account SET User_Login_Status = @p0, User_Last_Logout_DateTime = @p1 " &
                    "WHERE User_ID = @p2", intLoginStatus, dteDateTime, strUserID)
            Else
                DBHelper.ExecuteNonQuery("UPDATE ttec_account SET User_Login_Status = @p0, User_Last_Login_DateTime = @p1, " &
                    "User_Last_Login_HostName = @p2, User_Last_Login_HostIP = @p3 WHERE User_ID = @p4", intLoginStatus,
                    dteDateTime, strHostName, strHostIP, strUserID)
            End If
            If strUserID = UserID Then
                UserLoginStatus = intLoginStatus
                If strStatus <> "LoggedOut" Then
                    UserLastLoginDateTime = dteDateTime
                    UserLastLoginHostName = strHostName
                    UserLastLoginHostIP = strHostIP
                End If
            End If
        End Sub
    End Class
End Namespace
