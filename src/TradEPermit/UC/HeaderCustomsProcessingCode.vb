Namespace Global.TradEPermit.UC

    Public Class HeaderCustomsProcessingCode
        Inherits PermitRecord

        Public Property AdditionalSequenceNumber As Integer
        Public Property CRNumber As String
        Public Property JobNumber As String
        Public Property ProcessingCodeOne As String
        Public Property ProcessingCodeThree As String
        Public Property ProcessingCodeTwo As String
        Public Property SequenceNumber As Integer
        Public Property UserID As String
    End Class
End Namespace
