' Stand-in for the maker's activation-key decoder (CalnoRix.Utilities.CalnoRixCryptoG), whose secret the source does
' not hold. It decodes no key: every key decodes to nothing and counts as expired, so the licence check refuses it.
Namespace Global.CalnoRix.Utilities

    Public Class CalnoRixCryptoG
        Public Sub New(ByVal strAlgorithm As String)
        End Sub

        ''' <summary>Decodes no key: the result is always empty.</summary>
        Public Function Decrypt(ByVal strKey As String) As String
            Return ""
        End Function

        Public Function DecryptDate(ByVal strKey As String) As Date
            Return Date.MinValue
        End Function

        Public Function GetExpireDate(ByVal strDecryptedKey As String) As Date
            Return Date.MinValue
        End Function

        ''' <summary>Days left on the licence: none.</summary>
        Public Function isExpired(ByVal strDecryptedKey As String, ByVal dteFrom As Date) As Integer
            Return 0
        End Function
    End Class
End Namespace
