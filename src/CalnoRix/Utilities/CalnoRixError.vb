Imports System.Xml

Namespace Global.CalnoRix.Utilities

    ''' <summary>The user's text for a database error number, from XML\CalnoRixError.xml.</summary>
    Public Class CalnoRixError
        ''' <summary>Returns the message kept for this database type and error number, or "" when none is kept.</summary>
        Public Shared Function GetXMLMessage(ByVal strDatabaseType As String, ByVal strErrorNumber As String) As String
            Dim strFile As String = CalnoRixRegReader.getXMLDirectory() & "CalnoRixError.xml"
            If Not IO.File.Exists(strFile) Then Return ""
            Dim objDoc As New XmlDocument()
            objDoc.Load(strFile)
            Dim objNode As XmlNode = objDoc.SelectSingleNode("/Errors/Database[@Type='" & strDatabaseType & "']/Error[@Number='" & strErrorNumber & "']")
            If objNode Is Nothing Then Return ""
            Return objNode.InnerText
        End Function
    End Class
End Namespace
