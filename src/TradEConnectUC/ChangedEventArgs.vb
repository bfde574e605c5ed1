' Placeholder (owned by issue 6): TradEConnectUC.ChangedEventArgs, the parameter type of pnlDataAdapterExplorer.ObjectHasChange.
Namespace Global.TradEConnectUC
    Public Class ChangedEventArgs
        Inherits EventArgs
    End Class
End Namespace
