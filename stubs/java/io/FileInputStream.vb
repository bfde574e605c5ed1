' Placeholder (owned by issue 7): J# java.io.FileInputStream, as ZipUtility calls it.
Namespace Global.java.io
    Public Class FileInputStream
        Public Sub New(ByVal name As String)
            Throw New NotImplementedException("Pending")
        End Sub

        Public Function read(ByVal b As SByte(), ByVal off As Integer, ByVal len As Integer) As Integer
            Throw New NotImplementedException("Pending")
        End Function

        Public Sub close()
            Throw New NotImplementedException("Pending")
        End Sub
    End Class
End Namespace
