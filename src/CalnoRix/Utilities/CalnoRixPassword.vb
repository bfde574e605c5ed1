' Placeholder (owned by issue 3): CalnoRixPassword, with only the members its callers use
Namespace Global.CalnoRix.Utilities

    Public Class CalnoRixPassword
        Public Function EncryptPassword(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Property PasswordToEncrypt As Object
    End Class
End Namespace
