' Stands in for J#'s java.io.FileOutputStream (vjslib): a file opened for writing, appended to or replaced.
Namespace java.io
    Public Class FileOutputStream
        Friend ReadOnly Stream As System.IO.FileStream

        Public Sub New(ByVal strName As String, ByVal bolAppend As Boolean)
            If bolAppend Then
                Stream = New System.IO.FileStream(strName, System.IO.FileMode.Append, System.IO.FileAccess.Write)
            Else
                Stream = New System.IO.FileStream(strName, System.IO.FileMode.Create, System.IO.FileAccess.Write)
            End If
        End Sub
    End Class
End Namespace
