' Builds a ZIP archive from a list of file paths with the java.util.zip streams. CreateZip opens
' the archive, skips paths that DoesFileExist rejects, and adds each other file as a deflated
' entry named by its base name, copying it in 1,024-byte chunks. Nested Try/Finally blocks close
' each input file and the archive even when a step fails.
Imports java.io
Imports java.util.zip

Public Class ZipUtility
    Public Shared Function CreateZip(ByVal FileNames As String(), ByVal ZipFileName As String) As Boolean
        Dim ReturnValue As Boolean

        Try
            Dim sBuff As SByte()
            Dim JFIS As FileInputStream
            Dim JZOS As ZipOutputStream
            Dim JZE As ZipEntry
            Dim FileName As String
            Dim Length As Integer
            ' Create the ZIP file
            JZOS = New ZipOutputStream(New FileOutputStream(ZipFileName, False))
            ' The archive was opened with append False, so any existing file at ZipFileName is
            ' replaced; this Finally closes it even on error.
            Try

                ' Set
                sBuff = New SByte(1023) {}

                ' Compress the files
                For Each FileName In FileNames
                    ' Check whether file exists
                    If DoesFileExist(FileName) Then
                        ' Add ZIP entry to output stream.
                        JZE = New ZipEntry((New System.IO.FileInfo(FileName).Name))
                        JZE.setMethod(ZipEntry.DEFLATED)
                        JZOS.putNextEntry(JZE)

                        ' Define input stream
                        JFIS = New FileInputStream(FileName)
                        Try

                            ' Input -> Output
                            Length = 0
                            Length = JFIS.read(sBuff, 0, sBuff.Length)
                            ' read returns -1 at end of file, ending the loop; a 2,500-byte file
                            ' is written as 1024, 1024 and 452 bytes.
                            Do While (Length > 0)
                                JZOS.write(sBuff, 0, Length)
                                Length = JFIS.read(sBuff, 0, sBuff.Length)
                            Loop
                        Finally
                            JFIS.close()
                        End Try

                        ' Complete the entry
                        JZOS.closeEntry()
                    End If
                Next

            Finally
                ' Complete the ZIP file
                JZOS.close()
            End Try
            ReturnValue = True
        Catch ex As Exception
            ' Every failure reaches the caller, so any value returned is True.
            Throw ex
        End Try

        Return ReturnValue

    End Function


    Private Shared Function DoesFileExist(ByVal FileName As String) As Boolean
        Return System.IO.File.Exists(FileName)
    End Function
End Class
