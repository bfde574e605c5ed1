' Placeholder (owned by issue 6): the code-table manager, only the members the update forms call.
Namespace Global.TradEConnectUC
    Public Class HarmoniseSystemCodeMgr
        Public Shared Function GetInstance() As HarmoniseSystemCodeMgr
            Throw New NotImplementedException("Pending")
        End Function
        Default Public ReadOnly Property Item(ByVal strKey As String) As HarmoniseSystemCode
            Get
                Throw New NotImplementedException("Pending")
            End Get
        End Property
    End Class
End Namespace
