' Placeholder (owned by issue 11): MHXResetStatus, with only the members its callers use
Namespace Global.CalnoRixCommunication

    Public Class MHXResetStatus
        Public Function Dispose(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Function ShowDialog(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Sub New()
        End Sub
        Public Sub New(ParamArray args() As Object)
            Throw New NotImplementedException("Pending")
        End Sub
    End Class
End Namespace
