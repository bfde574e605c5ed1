' Placeholder (owned by issue 7): SupportingDocRef, with only the members its callers use
Namespace Global.TradEPermit.UC

    Public Class SupportingDocRef
        Public Property CRNumber As Object
        Public Property DocumentID As Object
        Public Property FileName As Object
        Public Property JobNumber As Object
        Public Property SequenceNumber As Object
        Public Property UserID As Object
    End Class
End Namespace
