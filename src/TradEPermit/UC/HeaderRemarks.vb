' Placeholder (owned by issue 7): HeaderRemarks, with only the members its callers use
Namespace Global.TradEPermit.UC

    Public Class HeaderRemarks
        Public Property CRNumber As Object
        Public Property JobNumber As Object
        Public Property Remarks As Object
        Public Property SequenceNumber As Object
        Public Property UserID As Object
    End Class
End Namespace
