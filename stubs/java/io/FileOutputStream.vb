' Placeholder (owned by issue 6): FileOutputStream, with only the members its callers use
Namespace Global.java.io

    Public Class FileOutputStream
        Public Sub New()
        End Sub
        Public Sub New(ParamArray args() As Object)
            Throw New NotImplementedException("Pending")
        End Sub
    End Class
End Namespace
