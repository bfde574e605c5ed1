Namespace Global.TradEPermit.UC

    Public Class HeaderCustomsProcedureCode
        Inherits PermitRecord

        Public ReadOnly Property HeaderCustomsProcessingCodes As New List(Of HeaderCustomsProcessingCode)
        Public Property CRNumber As String
        Public Property CustomsProcedureCode As String
        Public Property JobNumber As String
        Public Property SequenceNumber As Integer
        Public Property UserID As String
    End Class
End Namespace
