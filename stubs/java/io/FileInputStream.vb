' Stands in for J#'s java.io.FileInputStream (vjslib): reads a file into signed-byte buffers.
Namespace java.io
    Public Class FileInputStream
        Private mobjStream As System.IO.FileStream

        Public Sub New(ByVal strName As String)
            mobjStream = New System.IO.FileStream(strName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
        End Sub

        ''' <summary>Returns the number of bytes read, or -1 at the end of the file (as Java does).</summary>
        Public Function read(ByVal sBuff As SByte(), ByVal intOffset As Integer, ByVal intLength As Integer) As Integer
            Dim bytBuff(intLength - 1) As Byte
            Dim intRead As Integer = mobjStream.Read(bytBuff, 0, intLength)
            If intRead <= 0 AndAlso intLength > 0 Then Return -1
            Buffer.BlockCopy(bytBuff, 0, sBuff, intOffset, intRead)
            Return intRead
        End Function

        Public Sub close()
            mobjStream.Dispose()
        End Sub
    End Class
End Namespace
