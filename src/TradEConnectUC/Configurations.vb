' Placeholder (owned by issue 3): Configurations, with only the members its callers use
Namespace Global.TradEConnectUC

    Public Class Configurations
        Implements IEnumerable
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Throw New NotImplementedException("Pending")
        End Function
        Default Public ReadOnly Property Item(ByVal key As Object) As Object
            Get
                Throw New NotImplementedException("Pending")
            End Get
        End Property
        Public Sub New()
        End Sub
        Public Sub New(ParamArray args() As Object)
            Throw New NotImplementedException("Pending")
        End Sub
    End Class
End Namespace
