Namespace Global.TradEPermit.UC

    Public Class ItemCASCProduct
        Inherits PermitRecord

        Public ReadOnly Property ItemCASCProductAdditionals As New List(Of ItemCASCProductAdditional)
        Public Property CASCProductCode As String
        Public Property CASCProductQuantity As Double
        Public Property CASCProductUOM As String
        Public Property CRNumber As String
        Public Property ItemNumber As Integer
        Public Property JobNumber As String
        Public Property SequenceNumber As Integer
        Public Property UserID As String
    End Class
End Namespace
