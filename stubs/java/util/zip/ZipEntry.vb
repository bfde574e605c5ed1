' Placeholder (owned by issue 7): J# java.util.zip.ZipEntry, as ZipUtility calls it.
Namespace Global.java.util.zip
    Public Class ZipEntry
        Public Shared DEFLATED As Integer = 8

        Public Sub New(ByVal name As String)
            Throw New NotImplementedException("Pending")
        End Sub

        Public Sub setMethod(ByVal method As Integer)
            Throw New NotImplementedException("Pending")
        End Sub
    End Class
End Namespace
