Imports CalnoRix.Utilities

Namespace Global.TradEConnectUC

    ''' <summary>
    ''' The maintenance members of Account (User Profile panel): the ObjectChanged event the panel follows, the row
    ''' text (the user ID) and the edit form frmAccount.
    ''' </summary>
    Partial Public Class Account

        Public Event ObjectChanged(ByVal sender As Object, ByVal e As ChangedEventArgs)

        Private Sub OnObjectChanged(ByVal enmChange As ChangedEventArgs.eChange)
            RaiseEvent ObjectChanged(Me, New ChangedEventArgs(enmChange))
        End Sub

        Public Overrides Function ToString() As String
            Return UserID
        End Function

        ''' <summary>
        ''' The edit form of a user profile. A new account takes a password (stored upper-cased and encrypted, as the
        ''' login box compares it) and is saved; an edited one is updated. Either way the account reports the change
        ''' through ObjectChanged.
        ''' </summary>
        Public Class frmAccount
            Inherits CalnoRix.Windows.Control.Base.frmCodeMaintenance

            Public Sub New(ByVal objRecord As Account)
                MyBase.New("User Profile", objRecord, New String() {"UserID"}, FieldsOf(objRecord))
            End Sub

            ''' <summary>The fields shown; Password only for a new account (one with no user ID).</summary>
            Private Shared Function FieldsOf(ByVal objRecord As Account) As String()
                Dim strFields As New List(Of String)(New String() {"UserID", "Password", "Name1", "Name2", "Name3", _
                    "Address1", "Address2", "TelephoneNumber", "FaxNumber", "Email", "Role", "AccountTypeForMenu", "Department", "Nationality", _
                    "ICNumber", "MailboxID", "CRNumber"})
                If Len(Trim(objRecord.UserID)) <> 0 Then
                    strFields.Remove("Password")
                End If
                Return strFields.ToArray()
            End Function

            Protected Overrides Sub SaveRecord()
                Dim objAccount As Account = CType(mobjRecord, Account)
                If mbolNewRecord Then
                    Dim objPassword As New CalnoRixPassword
                    objPassword.PasswordToEncrypt = UCase(objAccount.Password)
                    objAccount.Password = objPassword.EncryptPassword()
                    objAccount.PasswordChangeDate = Now
                    objAccount.RegistrationDate = Now
                End If
                MyBase.SaveRecord()
                If mbolNewRecord Then
                    objAccount.OnObjectChanged(ChangedEventArgs.eChange.Add)
                Else
                    objAccount.OnObjectChanged(ChangedEventArgs.eChange.Update)
                End If
            End Sub
        End Class
    End Class
End Namespace
