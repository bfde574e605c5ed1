Namespace Global.TradEPermit.UC

    Public Class ItemCASCProductAdditional
        Inherits PermitRecord

        Public Property AdditionalSequenceNumber As Integer
        Public Property CASCCodeOne As String
        Public Property CASCCodeThree As String
        Public Property CASCCodeTwo As String
        Public Property CASCProductCode As String
        Public Property CRNumber As String
        Public Property EndUseDescription1 As String
        Public Property ItemNumber As Integer
        Public Property JobNumber As String
        Public Property SequenceNumber As Integer
        Public Property UserID As String
    End Class
End Namespace
