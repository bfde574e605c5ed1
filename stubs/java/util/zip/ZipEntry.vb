' Stands in for J#'s java.util.zip.ZipEntry (vjslib): the name and compression method of one zip entry.
Namespace java.util.zip
    Public Class ZipEntry
        Public Const STORED As Integer = 0
        Public Const DEFLATED As Integer = 8

        Friend ReadOnly Name As String
        Friend Method As Integer = DEFLATED

        Public Sub New(ByVal strName As String)
            Name = strName
        End Sub

        Public Sub setMethod(ByVal intMethod As Integer)
            Method = intMethod
        End Sub
    End Class
End Namespace
