Imports CalnoRix.Utilities
Imports TradEConnectDC

Namespace Global.TradEConnectUC

    ''' <summary>
    ''' A user of the program: one row of ttec_account, keyed by UserID. The maintenance members (ObjectChanged,
    ''' ToString, frmAccount) are in Account.Maintenance.vb.
    ''' </summary>
    Partial Public Class Account
        ''' <summary>
        ''' LoadRecord adds its WHERE clause to this.
        ''' </summary>
        Private Const SELECT_SQL As String = "SELECT * FROM ttec_account"

        ''' <summary>
        ''' UserID is the row key. Unlike the other text fields it starts as Nothing, and LoadRecord
        ''' sets it back to Nothing when no row is found.
        ''' </summary>
        Private mstrUserID As String
        Public Property UserID() As String
            Get
                Return mstrUserID
            End Get
            Set(ByVal Value As String)
                mstrUserID = Value
            End Set
        End Property
        ''' <summary>
        ''' Once saved through frmAccount or ChangePassword, this holds the encrypted text, not the
        ''' typed password.
        ''' </summary>
        Private mstrPassword As String
        Public Property Password() As String
            Get
                Return mstrPassword
            End Get
            Set(ByVal Value As String)
                mstrPassword = Value
            End Set
        End Property
        Private mstrName1 As String = ""
        Public Property Name1() As String
            Get
                Return mstrName1
            End Get
            Set(ByVal Value As String)
                mstrName1 = Value
            End Set
        End Property
        Private mstrName2 As String = ""
        Public Property Name2() As String
            Get
                Return mstrName2
            End Get
            Set(ByVal Value As String)
                mstrName2 = Value
            End Set
        End Property
        Private mstrName3 As String = ""
        Public Property Name3() As String
            Get
                Return mstrName3
            End Get
            Set(ByVal Value As String)
                mstrName3 = Value
            End Set
        End Property
        Private mstrAddress1 As String = ""
        Public Property Address1() As String
            Get
                Return mstrAddress1
            End Get
            Set(ByVal Value As String)
                mstrAddress1 = Value
            End Set
        End Property
        Private mstrAddress2 As String = ""
        Public Property Address2() As String
            Get
                Return mstrAddress2
            End Get
            Set(ByVal Value As String)
                mstrAddress2 = Value
            End Set
        End Property
        Private mstrTelephoneNumber As String = ""
        Public Property TelephoneNumber() As String
            Get
                Return mstrTelephoneNumber
            End Get
            Set(ByVal Value As String)
                mstrTelephoneNumber = Value
            End Set
        End Property
        Private mstrFaxNumber As String = ""
        Public Property FaxNumber() As String
            Get
                Return mstrFaxNumber
            End Get
            Set(ByVal Value As String)
                mstrFaxNumber = Value
            End Set
        End Property
        Private mstrEmail As String = ""
        Public Property Email() As String
            Get
                Return mstrEmail
            End Get
            Set(ByVal Value As String)
                mstrEmail = Value
            End Set
        End Property
        ''' <summary>
        ''' MinDate stands for a blank date here. DateOf reads a NULL column as MinDate, and DBDate
        ''' writes MinDate back as NULL.
        ''' </summary>
        Private mdtePasswordChangeDate As Date = CalnoRixConstant.MinDate
        Public Property PasswordChangeDate() As Date
            Get
                Return mdtePasswordChangeDate
            End Get
            Set(ByVal Value As Date)
                mdtePasswordChangeDate = Value
            End Set
        End Property
        Private mstrRole As String = ""
        Public Property Role() As String
            Get
                Return mstrRole
            End Get
            Set(ByVal Value As String)
                mstrRole = Value
            End Set
        End Property
        Private mstrAccountTypeForMenu As String = ""
        Public Property AccountTypeForMenu() As String
            Get
                Return mstrAccountTypeForMenu
            End Get
            Set(ByVal Value As String)
                mstrAccountTypeForMenu = Value
            End Set
        End Property
        Private mstrDepartment As String = ""
        Public Property Department() As String
            Get
                Return mstrDepartment
            End Get
            Set(ByVal Value As String)
                mstrDepartment = Value
            End Set
        End Property
        Private mstrNationality As String = ""
        Public Property Nationality() As String
            Get
                Return mstrNationality
            End Get
            Set(ByVal Value As String)
                mstrNationality = Value
            End Set
        End Property
        Private mstrICNumber As String = ""
        Public Property ICNumber() As String
            Get
                Return mstrICNumber
            End Get
            Set(ByVal Value As String)
                mstrICNumber = Value
            End Set
        End Property
        Private mstrMailboxID As String = ""
        Public Property MailboxID() As String
            Get
                Return mstrMailboxID
            End Get
            Set(ByVal Value As String)
                mstrMailboxID = Value
            End Set
        End Property
        Private mstrMailboxTypeForSequence As String = ""
        Public Property MailboxTypeForSequence() As String
            Get
                Return mstrMailboxTypeForSequence
            End Get
            Set(ByVal Value As String)
                mstrMailboxTypeForSequence = Value
            End Set
        End Property
        Private mdteRegistrationDate As Date = CalnoRixConstant.MinDate
        Public Property RegistrationDate() As Date
            Get
                Return mdteRegistrationDate
            End Get
            Set(ByVal Value As Date)
                mdteRegistrationDate = Value
            End Set
        End Property
        Private mstrCRNumber As String = ""
        Public Property CRNumber() As String
            Get
                Return mstrCRNumber
            End Get
            Set(ByVal Value As String)
                mstrCRNumber = Value
            End Set
        End Property
        Private mstrSerialKey As String = ""
        Public Property SerialKey() As String
            Get
                Return mstrSerialKey
            End Get
            Set(ByVal Value As String)
                mstrSerialKey = Value
            End Set
        End Property
        Private mstrDBExtPath As String = ""
        Public Property DBExtPath() As String
            Get
                Return mstrDBExtPath
            End Get
            Set(ByVal Value As String)
                mstrDBExtPath = Value
            End Set
        End Property
        ''' <summary>
        ''' Save always inserts 0 for this column. Only UpdateUserLoginStatus changes it afterwards.
        ''' </summary>
        Private mintUserLoginStatus As Integer
        Public Property UserLoginStatus() As Integer
            Get
                Return mintUserLoginStatus
            End Get
            Set(ByVal Value As Integer)
                mintUserLoginStatus = Value
            End Set
        End Property
        Private mdteUserLastLoginDateTime As Date = CalnoRixConstant.MinDate
        Public Property UserLastLoginDateTime() As Date
            Get
                Return mdteUserLastLoginDateTime
            End Get
            Set(ByVal Value As Date)
                mdteUserLastLoginDateTime = Value
            End Set
        End Property
        Private mstrUserLastLoginHostName As String = ""
        Public Property UserLastLoginHostName() As String
            Get
                Return mstrUserLastLoginHostName
            End Get
            Set(ByVal Value As String)
                mstrUserLastLoginHostName = Value
            End Set
        End Property
        Private mstrUserLastLoginHostIP As String = ""
        Public Property UserLastLoginHostIP() As String
            Get
                Return mstrUserLastLoginHostIP
            End Get
            Set(ByVal Value As String)
                mstrUserLastLoginHostIP = Value
            End Set
        End Property

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Only the key is set here. LoadRecord has to be called to fill the rest.
        ''' </summary>
        Public Sub New(ByVal strUserID As String)
            UserID = strUserID
        End Sub

        ''' <summary>Loads the row of UserID. When there is none, UserID becomes Nothing and the rest is cleared.</summary>
        Public Sub LoadRecord()
            ' The key is trimmed before the lookup. VB's Trim turns a Nothing UserID into "".
            Dim dtAccount As DataTable = DBHelper.GetDataTable(SELECT_SQL & " WHERE User_ID = @p0", Trim(UserID))
            If dtAccount.Rows.Count = 0 Then
                ' When no row is found, passing Nothing clears every field to its blank value.
                FillFromRow(Nothing)
            Else
                FillFromRow(dtAccount.Rows(0))
            End If
        End Sub

        ''' <summary>
        ''' This takes a row from a SELECT * of ttec_account. Each column named below must exist in
        ''' that row's table, or the indexer throws. Nothing resets the account to blanks.
        ''' </summary>
        Friend Sub FillFromRow(ByVal drAccount As DataRow)
            If drAccount Is Nothing Then
                UserID = Nothing
            Else
                ' The stored key is taken as it is, without trimming.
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
            ' A missing row or a NULL status reads as 0.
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
            ' A missing row or a NULL column gives "".
            If drRow Is Nothing OrElse IsDBNull(drRow(strColumn)) Then Return ""
            Return CStr(drRow(strColumn))
        End Function

        Private Shared Function DateOf(ByVal drRow As DataRow, ByVal strColumn As String) As Date
            ' A missing row or a NULL column gives MinDate, the blank date.
            If drRow Is Nothing OrElse IsDBNull(drRow(strColumn)) Then Return CalnoRixConstant.MinDate
            Return CDate(drRow(strColumn))
        End Function

        ''' <summary>The stored date of a blank date (MinDate) is NULL.</summary>
        Private Shared Function DBDate(ByVal dteValue As Date) As Object
            ' Nothing here reaches DBHelper.NewCommand, which binds it as DBNull. A blank date
            ' therefore round-trips as NULL.
            If dteValue = CalnoRixConstant.MinDate Then Return Nothing
            Return dteValue
        End Function

        Private Function Values() As Object()
            Return New Object() {UserID, Password, Name1, Name2, Name3, Address1, Address2, TelephoneNumber, FaxNumber,
                Email, DBDate(PasswordChangeDate), Role, AccountTypeForMenu, Department, Nationality, ICNumber, MailboxID,
                MailboxTypeForSequence, DBDate(RegistrationDate), CRNumber, SerialKey, DBExtPath, Now}
        End Function

        Public Sub Save()
            ' User_Login_Status is written as the literal 0. The last-login columns are not part
            ' of the insert.
            DBHelper.ExecuteNonQuery("INSERT INTO ttec_account (User_ID, Password, Name_1, Name_2, Name_3, Address_1, " &
                "Address_2, Telephone_Number, Fax_Number, Email, Password_Change_Date, Role, Account_Type_For_Menu, " &
                "Department, Nationality, IC_Number, Mailbox_ID, Mailbox_Type_For_Sequence, Registration_Date, CR_Number, " &
                "Serial_Key, DB_Ext_Path, Time_Stamp, User_Login_Status) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, " &
                "@p8, @p9, @p10, @p11, @p12, @p13, @p14, @p15, @p16, @p17, @p18, @p19, @p20, @p21, @p22, 0)", Values())
        End Sub

        Public Sub Update()
            ' @p0, the key, appears only in WHERE, so Update can't change a user ID. It also
            ' leaves the login status and last-login columns as they are.
            DBHelper.ExecuteNonQuery("UPDATE ttec_account SET Password = @p1, Name_1 = @p2, Name_2 = @p3, Name_3 = @p4, " &
                "Address_1 = @p5, Address_2 = @p6, Telephone_Number = @p7, Fax_Number = @p8, Email = @p9, " &
                "Password_Change_Date = @p10, Role = @p11, Account_Type_For_Menu = @p12, Department = @p13, " &
                "Nationality = @p14, IC_Number = @p15, Mailbox_ID = @p16, Mailbox_Type_For_Sequence = @p17, " &
                "Registration_Date = @p18, CR_Number = @p19, Serial_Key = @p20, DB_Ext_Path = @p21, Time_Stamp = @p22 " &
                "WHERE User_ID = @p0", Values())
        End Sub

        Public Sub Delete()
            ' The key is used untrimmed, as held, unlike LoadRecord.
            DBHelper.ExecuteNonQuery("DELETE FROM ttec_account WHERE User_ID = @p0", UserID)
        End Sub

        ''' <summary>Stores the already encrypted password of a user and stamps the password change date.</summary>
        Public Sub ChangePassword(ByVal strUserID As String, ByVal strEncryptedPassword As String)
            ' @p1 is bound once and used twice, so Password_Change_Date and Time_Stamp get the
            ' same time. The parameters are numbered by position: password @p0, time @p1, user
            ' @p2.
            DBHelper.ExecuteNonQuery("UPDATE ttec_account SET Password = @p0, Password_Change_Date = @p1, Time_Stamp = @p1 " &
                "WHERE User_ID = @p2", strEncryptedPassword, Now, strUserID)
            ' The in-memory copy is updated only when the change is for this account, so it
            ' matches what was stored.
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
            ' Any status other than "LoggedOut" is recorded as a login.
            If strStatus = "LoggedOut" Then
                ' The logout time is written only to the database. This class has no field for it.
                DBHelper.ExecuteNonQuery("UPDATE ttec_account SET User_Login_Status = @p0, User_Last_Logout_DateTime = @p1 " &
                    "WHERE User_ID = @p2", intLoginStatus, dteDateTime, strUserID)
            Else
                DBHelper.ExecuteNonQuery("UPDATE ttec_account SET User_Login_Status = @p0, User_Last_Login_DateTime = @p1, " &
                    "User_Last_Login_HostName = @p2, User_Last_Login_HostIP = @p3 WHERE User_ID = @p4", intLoginStatus,
                    dteDateTime, strHostName, strHostIP, strUserID)
            End If
            If strUserID = UserID Then
                UserLoginStatus = intLoginStatus
                ' A logout updates only the in-memory status. The last-login fields keep the
                ' values of the previous login.
                If strStatus <> "LoggedOut" Then
                    UserLastLoginDateTime = dteDateTime
                    UserLastLoginHostName = strHostName
                    UserLastLoginHostIP = strHostIP
                End If
            End If
        End Sub
    End Class
End Namespace
