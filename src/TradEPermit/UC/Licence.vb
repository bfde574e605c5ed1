Namespace Global.TradEPermit.UC

    Public Class Licence
        Inherits PermitRecord

        Public Property CRNumber As String
        Public Property IDNumber As String
        Public Property JobNumber As String
        Public Property SequenceNumber As Integer
        Public Property UserID As String
    End Class
End Namespace
