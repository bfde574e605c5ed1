Namespace Global.TradEPermit.UC

    Public Class ItemDescription
        Inherits PermitRecord

        Public Property CRNumber As String
        Public Property Description1 As String
        Public Property Description10 As String
        Public Property Description11 As String
        Public Property Description2 As String
        Public Property Description3 As String
        Public Property Description4 As String
        Public Property Description5 As String
        Public Property Description6 As String
        Public Property Description7 As String
        Public Property Description8 As String
        Public Property Description9 As String
        Public Property DescriptionType As String
        Public Property ItemNumber As Integer
        Public Property JobNumber As String
        Public Property SequenceNumber As Integer
        Public Property UserID As String
    End Class
End Namespace
