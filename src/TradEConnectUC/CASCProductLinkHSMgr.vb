' Placeholder (owned by issue 6): the code-table manager, only the members the update forms call.
Namespace Global.TradEConnectUC
    Public Class CASCProductLinkHSMgr
        Public Shared Function GetInstance() As CASCProductLinkHSMgr
            Throw New NotImplementedException("Pending")
        End Function
        Default Public ReadOnly Property Item(ByVal strKey As String) As CASCProductLinkHS
            Get
                Throw New NotImplementedException("Pending")
            End Get
        End Property
    End Class
End Namespace
