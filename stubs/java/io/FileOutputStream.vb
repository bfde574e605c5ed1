' Stands in for J#'s java.io.FileOutputStream (vjslib): a file opened for writing, appended to or replaced.
Namespace java.io
    Public Class FileOutputStream
        Friend ReadOnly Stream As System.IO.FileStream

        Public Sub New(ByVal strName As String, ByVal bolAppend As Boolean)
            Stream = New System.IO.FileStream(strName, If(bolAppend, System.IO.FileMode.Append, System.IO.FileMode.Create), System.IO.FileAccess.Write)
        End Sub
    End Class
End Namespace
