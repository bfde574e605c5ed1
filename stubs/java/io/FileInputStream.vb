' Placeholder (owned by issue 6): FileInputStream, with only the members its callers use
Namespace Global.java.io

    Public Class FileInputStream
        Public Sub New()
        End Sub
        Public Sub New(ParamArray args() As Object)
            Throw New NotImplementedException("Pending")
        End Sub
        Public Function close(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Function read(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
    End Class
End Namespace
