' Placeholder (owned by issue 3): SequenceNumbers, with only the members its callers use
Namespace Global.TradEConnectUC

    Public Class SequenceNumbers
        Implements IEnumerable
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Throw New NotImplementedException("Pending")
        End Function
        Public Property Count As Object
        Public Sub New()
        End Sub
        Public Sub New(ParamArray args() As Object)
            Throw New NotImplementedException("Pending")
        End Sub
    End Class
End Namespace
