' Placeholder (owned by issue 7): J# java.util.zip.ZipOutputStream, as ZipUtility calls it.
Namespace Global.java.util.zip
    Public Class ZipOutputStream
        Public Sub New(ByVal out As java.io.FileOutputStream)
            Throw New NotImplementedException("Pending")
        End Sub

        Public Sub putNextEntry(ByVal e As ZipEntry)
            Throw New NotImplementedException("Pending")
        End Sub

        Public Sub write(ByVal b As SByte(), ByVal off As Integer, ByVal len As Integer)
            Throw New NotImplementedException("Pending")
        End Sub

        Public Sub closeEntry()
            Throw New NotImplementedException("Pending")
        End Sub

        Public Sub close()
            Throw New NotImplementedException("Pending")
        End Sub
    End Class
End Namespace
