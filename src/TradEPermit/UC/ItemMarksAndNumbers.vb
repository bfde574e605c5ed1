Namespace Global.TradEPermit.UC

    Public Class ItemMarksAndNumbers
        Inherits PermitRecord

        Public Property CRNumber As String
        Public Property ItemNumber As Integer
        Public Property JobNumber As String
        Public Property MarksAndNumbers As String
        Public Property SequenceNumber As Integer
        Public Property UserID As String
    End Class
End Namespace
