' Placeholder (owned by issue 7): J# java.io.FileOutputStream, as ZipUtility calls it.
Namespace Global.java.io
    Public Class FileOutputStream
        Public Sub New(ByVal name As String, ByVal append As Boolean)
            Throw New NotImplementedException("Pending")
        End Sub
    End Class
End Namespace
