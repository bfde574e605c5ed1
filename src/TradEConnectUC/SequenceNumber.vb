' Placeholder (owned by issue 3): SequenceNumber, with only the members its callers use
Namespace Global.TradEConnectUC

    Public Class SequenceNumber
        Public Property CompanyCRNumber As Object
        Public Function LoadRecord(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Property PermitEndSequence As Object
        Public Property PermitSequence As Object
        Public Property PermitSequenceDate As Object
        Public Property PermitStartSequence As Object
        Public Function Save(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Property SequenceRangeType As Object
        Public Function Update(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Sub New()
        End Sub
        Public Sub New(ParamArray args() As Object)
            Throw New NotImplementedException("Pending")
        End Sub
    End Class
End Namespace
