' Placeholder (owned by issue 3): TradEConnectUC.SequenceNumber with the members the data adapter calls.
Namespace Global.TradEConnectUC
    Public Class SequenceNumber
        Public Property PermitSequenceDate As Date
        Public Property PermitSequence As Integer
        Public Property PermitStartSequence As Integer
        Public Property PermitEndSequence As Integer
        Public Property CompanyCRNumber As String
        Public Property SequenceRangeType As String

        Public Sub New()
        End Sub

        Public Sub New(ByVal strCRNumber As String, ByVal strMailboxTypeForSequence As String)
            Throw New NotImplementedException("Pending")
        End Sub

        Public Sub LoadRecord()
            Throw New NotImplementedException("Pending")
        End Sub

        Public Sub Update()
            Throw New NotImplementedException("Pending")
        End Sub

        Public Sub Save()
            Throw New NotImplementedException("Pending")
        End Sub
    End Class
End Namespace
