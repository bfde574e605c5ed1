Namespace Global.TradEPermit.UC

    Public Class SupportingDocRef
        Inherits PermitRecord

        Public Property CRNumber As String
        Public Property DocumentID As String
        Public Property FileName As String
        Public Property JobNumber As String
        Public Property SequenceNumber As Integer
        Public Property UserID As String
    End Class
End Namespace
