' Placeholder (owned by issue 6): ZipEntry, with only the members its callers use
Namespace Global.java.util.zip

    Public Class ZipEntry
        Public Shared Property DEFLATED As Object
        Public Sub New()
        End Sub
        Public Sub New(ParamArray args() As Object)
            Throw New NotImplementedException("Pending")
        End Sub
        Public Function setMethod(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
    End Class
End Namespace
