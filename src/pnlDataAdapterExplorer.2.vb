' Placeholder (owned by issue 7): pnlDataAdapterExplorer's message list, with only the members its callers use
Partial Public Class pnlDataAdapterExplorer

    Private Function LoadTradeNetMessages() As DataTable
        Throw New NotImplementedException("Pending")
    End Function
End Class
