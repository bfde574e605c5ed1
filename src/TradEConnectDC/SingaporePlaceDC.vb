' Placeholder (owned by issue 6): the Singapore place data class, only the member the update forms call.
Namespace Global.TradEConnectDC
    Public Class SingaporePlaceDC
        Public Function LoadProxy() As DataSet
            Throw New NotImplementedException("Pending")
        End Function
    End Class
End Namespace
