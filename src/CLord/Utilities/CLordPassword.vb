' Placeholder (owned by issue 3): CLordPassword, with only the members its callers use
Namespace Global.CLord.Utilities

    Public Class CLordPassword
        Public Function EncryptPassword(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Property PasswordToEncrypt As Object
    End Class
End Namespace
