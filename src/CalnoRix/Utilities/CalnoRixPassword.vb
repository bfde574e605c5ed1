Imports System.Security.Cryptography
Imports System.Text

Namespace Global.CalnoRix.Utilities

    ''' <summary>
    ''' The stored form of a password: the SHA-256 hash of its text, as upper-case hex. One-way; login and change
    ''' password compare the stored form with the form of the text typed.
    ''' </summary>
    Public Class CalnoRixPassword
        Private mstrPasswordToEncrypt As String = ""

        Public Property PasswordToEncrypt() As String
            Get
                Return mstrPasswordToEncrypt
            End Get
            Set(ByVal Value As String)
                mstrPasswordToEncrypt = Value
            End Set
        End Property

        Public Function EncryptPassword() As String
            Dim bytHash() As Byte
            Dim sbHex As New StringBuilder()
            Using objSHA As SHA256 = SHA256.Create()
                bytHash = objSHA.ComputeHash(Encoding.UTF8.GetBytes("" & mstrPasswordToEncrypt))
            End Using
            For Each bytValue As Byte In bytHash
                sbHex.Append(bytValue.ToString("X2"))
            Next
            Return sbHex.ToString()
        End Function
    End Class
End Namespace
