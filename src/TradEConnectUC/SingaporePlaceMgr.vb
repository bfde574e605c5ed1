' Placeholder (owned by issue 6): the code-table manager, only the members the update forms call.
Namespace Global.TradEConnectUC
    Public Class SingaporePlaceMgr
        Public Shared Function GetInstance() As SingaporePlaceMgr
            Throw New NotImplementedException("Pending")
        End Function
        Default Public ReadOnly Property Item(ByVal strKey As String) As SingaporePlace
            Get
                Throw New NotImplementedException("Pending")
            End Get
        End Property
    End Class
End Namespace
