' Placeholder (owned by issue 3): the members pnlAccount calls.
Namespace Global.TradEConnectUC

    Public Class AccountMgr
        Inherits DictionaryBase

        Public Shared Function GetInstance() As AccountMgr
            Throw New NotImplementedException("Pending")
        End Function

        Public Shared Sub GetInstanceRefresh()
            Throw New NotImplementedException("Pending")
        End Sub

        Default Public ReadOnly Property Item(ByVal strUserID As String) As Account
            Get
                Throw New NotImplementedException("Pending")
            End Get
        End Property

        Public Sub Add(ByVal objAccount As Account)
            Throw New NotImplementedException("Pending")
        End Sub

        Public Sub Remove(ByVal strUserID As String)
            Throw New NotImplementedException("Pending")
        End Sub
    End Class
End Namespace
