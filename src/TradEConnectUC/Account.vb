' Placeholder (owned by issue 3): Account, with only the members its callers use
Namespace Global.TradEConnectUC

    Public Partial Class Account
        Public Event ObjectChanged(ByVal sender As Object, ByVal e As TradEConnectUC.ChangedEventArgs)
        Public Property AccountTypeForMenu As Object
        Public Property Address1 As Object
        Public Property Address2 As Object
        Public Property CRNumber As Object
        Public Function ChangePassword(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Property DBExtPath As Object
        Public Function Delete(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Property Department As Object
        Public Property Email As Object
        Public Property FaxNumber As Object
        Public Property ICNumber As Object
        Public Function LoadRecord(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Property MailboxID As Object
        Public Property MailboxTypeForSequence As Object
        Public Property Name1 As Object
        Public Property Name2 As Object
        Public Property Name3 As Object
        Public Property Nationality As Object
        Public Property Password As Object
        Public Property PasswordChangeDate As Object
        Public Property RegistrationDate As Object
        Public Property Role As Object
        Public Function Save(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Property SerialKey As Object
        Public Property TelephoneNumber As Object
        Public Function Update(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Function UpdateUserLoginStatus(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Property UserID As Object
        Public Property UserLastLoginDateTime As Object
        Public Property UserLastLoginHostIP As Object
        Public Property UserLastLoginHostName As Object
        Public Property UserLoginStatus As Object
        Public Sub New()
        End Sub
        Public Sub New(ParamArray args() As Object)
            Throw New NotImplementedException("Pending")
        End Sub
    End Class
End Namespace
