' Placeholder (owned by issue 6): HarmoniseSystemCodeMgr, with only the members its callers use
Namespace Global.TradEConnectUC

    Public Class HarmoniseSystemCodeMgr
        Implements IEnumerable
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Throw New NotImplementedException("Pending")
        End Function
        Public Function Add(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Property Count As Object
        Public Shared Function GetInstance(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Shared Function GetInstanceRefresh(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Function Item(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Function Remove(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
    End Class
End Namespace
