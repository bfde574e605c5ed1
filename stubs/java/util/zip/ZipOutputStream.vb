Imports System.IO.Compression

' Stands in for J#'s java.util.zip.ZipOutputStream (vjslib), over System.IO.Compression.ZipArchive.
Namespace java.util.zip
    Public Class ZipOutputStream
        Private mobjArchive As ZipArchive
        Private mobjEntry As System.IO.Stream
        Private mlstNames As New List(Of String)

        Public Sub New(ByVal objOut As java.io.FileOutputStream)
            mobjArchive = New ZipArchive(objOut.Stream, ZipArchiveMode.Create)
        End Sub

        Public Sub putNextEntry(ByVal objEntry As ZipEntry)
            closeEntry()
            If mlstNames.Contains(objEntry.Name) Then Throw New System.IO.IOException("duplicate entry: " & objEntry.Name)
            mlstNames.Add(objEntry.Name)
            Dim intLevel As CompressionLevel = CompressionLevel.Optimal
            ' A STORED entry needs no size or CRC here, whereas java.util.zip throws a
            ' ZipException when they are not set before putNextEntry.
            If objEntry.Method = ZipEntry.STORED Then
                intLevel = CompressionLevel.NoCompression
            End If
            mobjEntry = mobjArchive.CreateEntry(objEntry.Name, intLevel).Open()
        End Sub

        Public Sub write(ByVal sBuff As SByte(), ByVal intOffset As Integer, ByVal intLength As Integer)
            Dim bytBuff(intLength - 1) As Byte
            Buffer.BlockCopy(sBuff, intOffset, bytBuff, 0, intLength)
            mobjEntry.Write(bytBuff, 0, intLength)
        End Sub

        Public Sub closeEntry()
            If mobjEntry IsNot Nothing Then mobjEntry.Dispose()
            mobjEntry = Nothing
        End Sub

        ''' <summary>Finishes the zip and closes the file under it.</summary>
        Public Sub close()
            closeEntry()
            mobjArchive.Dispose()
        End Sub
    End Class
End Namespace
