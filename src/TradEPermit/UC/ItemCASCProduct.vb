' Placeholder (owned by issue 7): ItemCASCProduct, with only the members its callers use
Namespace Global.TradEPermit.UC

    Public Class ItemCASCProduct
        Public Property CASCProductCode As Object
        Public Property CASCProductQuantity As Object
        Public Property CASCProductUOM As Object
        Public Property CRNumber As Object
        Public Function ItemCASCProductAdditionals(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Property ItemNumber As Object
        Public Property JobNumber As Object
        Public Property SequenceNumber As Object
        Public Property UserID As Object
    End Class
End Namespace
