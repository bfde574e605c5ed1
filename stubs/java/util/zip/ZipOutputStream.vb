' Placeholder (owned by issue 6): ZipOutputStream, with only the members its callers use
Namespace Global.java.util.zip

    Public Class ZipOutputStream
        Public Sub New()
        End Sub
        Public Sub New(ParamArray args() As Object)
            Throw New NotImplementedException("Pending")
        End Sub
        Public Function close(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Function closeEntry(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Function putNextEntry(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Function write(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
    End Class
End Namespace
