' Stands in for the Windows Script Runtime's Scripting.FileSystemObject (scrrun.dll, a COM class) that frmDBBackup
' makes with CreateObject("Scripting.FileSystemObject"); CreateObject finds this class by its ProgId. Only DeleteFile,
' the member the program calls, is here.
Imports System.IO
Imports System.Runtime.InteropServices

Namespace Scripting
    <ComVisible(True), ProgId("Scripting.FileSystemObject")>
    Public Class FileSystemObject

        ''' <summary>Deletes the file named, or every file of its folder that fits the wildcards (* and ?) of its
        ''' last part; fails when no file fits.</summary>
        Public Sub DeleteFile(ByVal FileSpec As String)
            Dim strName As String = Path.GetFileName(FileSpec)
            Dim strFiles() As String
            If strName.IndexOfAny("*?".ToCharArray()) >= 0 Then
                strFiles = Directory.GetFiles(Path.GetDirectoryName(Path.GetFullPath(FileSpec)), strName)
            ElseIf File.Exists(FileSpec) Then
                strFiles = New String() {FileSpec}
            Else
                strFiles = New String() {}
            End If
            If strFiles.Length = 0 Then
                Throw New FileNotFoundException("File not found", FileSpec)
            End If
            For Each strFile As String In strFiles
                File.Delete(strFile)
            Next
        End Sub
    End Class
End Namespace
