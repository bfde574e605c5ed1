' Placeholder (owned by issue 3): UIMenu, with only the members its callers use
Namespace Global.TradEConnectUC

    Public Class UIMenu
        Public Function GetMenuStructure(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Shared Property getInstance As Object
    End Class
End Namespace
