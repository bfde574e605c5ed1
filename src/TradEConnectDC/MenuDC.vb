' Placeholder (owned by issue 3): MenuDC, with only the members its callers use
Namespace Global.TradEConnectDC

    Public Class MenuDC
        Public Function GetRightByID(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
    End Class
End Namespace
