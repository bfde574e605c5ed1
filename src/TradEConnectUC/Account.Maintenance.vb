Imports TradEConnectDC

Namespace Global.TradEConnectUC

    ''' <summary>
    ''' The maintenance members of Account (User Profile panel): the profile fields, Save (a new account), Update,
    ''' Delete, the ObjectChanged event and the edit form frmAccount.
    ''' </summary>
    Partial Public Class Account

        Public Event ObjectChanged(ByVal sender As Object, ByVal e As ChangedEventArgs)

        Private Shared ReadOnly mstrProfileColumns() As String = {"Name_1", "Name_2", "Name_3", "Address_1", "Address_2", "Telephone_Number", _
            "Fax_Number", "Email", "Role", "Department", "Nationality", "IC_Number", "Mailbox_ID", "CR_Number"}

        Public Property Name1 As String = ""
        Public Property Name2 As String = ""
        Public Property Name3 As String = ""
        Public Property Address1 As String = ""
        Public Property Address2 As String = ""
        Public Property TelephoneNumber As String = ""
        Public Property FaxNumber As String = ""
        Public Property Email As String = ""
        Public Property PasswordChangeDate As Date = CalnoRix.Utilities.CalnoRixConstant.MinDate
        Public Property Role As String = ""
        Public Property Department As String = ""
        Public Property Nationality As String = ""
        Public Property ICNumber As String = ""
        Public Property RegistrationDate As Date = CalnoRix.Utilities.CalnoRixConstant.MinDate

        Private Function ProfileValues() As List(Of Object)
            Return New List(Of Object)(New Object() {Name1, Name2, Name3, Address1, Address2, TelephoneNumber, FaxNumber, Email, Role, _
                Department, Nationality, ICNumber, MailboxID, CRNumber})
        End Function

        ''' <summary>Inserts a new account (registered now, login status 0) and reports it added.</summary>
        Public Sub Save()
            Dim objValues As List(Of Object) = ProfileValues()
            Dim strParams As New List(Of String)
            For intIndex As Integer = 0 To objValues.Count - 1
                strParams.Add("@p" & intIndex)
            Next
            If RegistrationDate <= CalnoRix.Utilities.CalnoRixConstant.MinDate Then RegistrationDate = Now
            objValues.AddRange(New Object() {UserID, Password, RegistrationDate, Now})
            DBHelper.ExecuteNonQuery("INSERT INTO ttec_account (" & String.Join(", ", mstrProfileColumns) & ", User_ID, Password, Registration_Date, " & _
                "Time_Stamp, User_Login_Status) VALUES (" & String.Join(", ", strParams.ToArray()) & ", @p14, @p15, @p16, @p17, 0)", objValues.ToArray())
            RaiseEvent ObjectChanged(Me, New ChangedEventArgs(ChangedEventArgs.eChange.Add))
        End Sub

        ''' <summary>Writes the profile fields of this account and reports it updated.</summary>
        Public Sub Update()
            Dim objValues As List(Of Object) = ProfileValues()
            Dim strSets As New List(Of String)
            For intIndex As Integer = 0 To mstrProfileColumns.Length - 1
                strSets.Add(mstrProfileColumns(intIndex) & " = @p" & intIndex)
            Next
            objValues.AddRange(New Object() {Now, UserID})
            DBHelper.ExecuteNonQuery("UPDATE ttec_account SET " & String.Join(", ", strSets.ToArray()) & ", Time_Stamp = @p14 WHERE User_ID = @p15", objValues.ToArray())
            RaiseEvent ObjectChanged(Me, New ChangedEventArgs(ChangedEventArgs.eChange.Update))
        End Sub

        ''' <summary>Deletes this account's row.</summary>
        Public Sub Delete()
            DBHelper.ExecuteNonQuery("DELETE FROM ttec_account WHERE User_ID = @p0", UserID)
        End Sub

        Public Overrides Function ToString() As String
            Return UserID
        End Function

        ''' <summary>The edit form of a user profile: adds or updates the account it is given.</summary>
        Public Class frmAccount
            Inherits CalnoRix.Windows.Control.Base.frmCodeMaintenance

            Public Sub New(ByVal objRecord As Account)
                MyBase.New("User Profile", objRecord, New String() {"UserID"}, New String() {"UserID", "Name1", "Name2", "Name3", "Address1", "Address2", _
                    "TelephoneNumber", "FaxNumber", "Email", "Role", "Department", "Nationality", "ICNumber", "MailboxID", "CRNumber"})
            End Sub
        End Class
    End Class
End Namespace
