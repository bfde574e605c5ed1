' Placeholder (owned by issue 6): the code-table manager, only the members the update forms call.
Namespace Global.TradEConnectUC
    Public Class InternationalPortMgr
        Public Shared Function GetInstance() As InternationalPortMgr
            Throw New NotImplementedException("Pending")
        End Function
        Default Public ReadOnly Property Item(ByVal strKey As String) As InternationalPort
            Get
                Throw New NotImplementedException("Pending")
            End Get
        End Property
    End Class
End Namespace
