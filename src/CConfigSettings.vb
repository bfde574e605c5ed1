' Wraps one XML configuration file that is parsed once into an in-memory XmlDocument when an
' instance is constructed. The constructors first resolve the path, using either the given path or
' the executable's default, and then call LoadConfigDocument. Each public method finds its section
' by name anywhere in the document with a "//name" XPath, then addresses "add" elements by their
' key attribute. WriteSetting and RemoveSetting save the whole document back to disk after each
' change, while reads only use the in-memory copy. A missing section always raises
' InvalidOperationException.
Imports System.Xml

Public Class CConfigSettings
    ''' <summary>
    ''' Stays Nothing under the default constructor. Because VB treats Nothing as equal to
    ''' String.Empty, getConfigFilePath then falls back to the default file.
    ''' </summary>
    Private strConfigPath As String
    ''' <summary>
    ''' Cached document; LoadConfigDocument parses the file only while this is Nothing.
    ''' </summary>
    Private XMLDoc As XmlDocument

    Public ReadOnly Property ConfigLocation() As String
        Get
            Return strConfigPath
        End Get
    End Property

    Public Sub New()
        '*************************************************************************************
        'DESC : Default constructor.
        '*************************************************************************************
        strConfigPath = getConfigFilePath()
        ' The path must be set first, because LoadConfigDocument reads it through ConfigLocation.
        XMLDoc = LoadConfigDocument()

    End Sub

    Public Sub New(ByVal strConfigPath As String)
        '*************************************************************************************
        'DESC : Overloaded constructor. It takes the path to the configuration file as the parameter 
        'and loads the XML configuration document in memory. For any operations on configuration file it uses  
        'this XMLDoc object.
        '*************************************************************************************

        If strConfigPath <> String.Empty Then
            Me.strConfigPath = strConfigPath
        Else
            Me.strConfigPath = getConfigFilePath()
        End If

        XMLDoc = LoadConfigDocument()

    End Sub

    Public Function ReadSetting(ByVal strKey As String, ByVal strSectionName As String, Optional ByVal ThrowExceptionIfKeyNotFound As Boolean = True) As String
        '*************************************************************************************
        'DESC : Gets the value of the passed key from the configuration file.
        '*************************************************************************************
        Try
            Dim ValueNode As XmlElement
            Dim SectionNode As XmlNode

            ' The "//" prefix matches a section at any depth and takes the first one in document
            ' order.
            SectionNode = XMLDoc.SelectSingleNode("//" + strSectionName)

            If SectionNode Is Nothing Then
                Throw New InvalidOperationException(strSectionName + " section not found in config file.")

            End If

            ' Only direct "add" children of the section are searched. For example, the key
            ' "Server" builds the expression add[@key='Server'].
            ValueNode = CType(SectionNode.SelectSingleNode(String.Format("add[@key='{0}']", strKey)), XmlElement)

            If (ValueNode IsNot Nothing) Then
                ' GetAttribute returns an empty string when the element has no value attribute. A
                ' caller can therefore tell a key without a value ("") from a missing key (Nothing
                ' when throwing is turned off).
                Return ValueNode.GetAttribute("value")
            ElseIf ThrowExceptionIfKeyNotFound Then
                Throw New Exception("No Such Key Exist : " & strKey)
            Else : Return Nothing
            End If

        Catch ex As Exception
            ' A bare Throw rethrows the exception with its original stack trace intact.
            Throw
        End Try

    End Function

    Public Function WriteSetting(ByVal strKey As String, ByVal value As String, ByVal strSectionName As String) As Boolean
        '*************************************************************************************
        'DESC : Writes the value of the passed key in the configuration file.
        '*************************************************************************************

        Try

            Dim xmlAttribute As XmlAttribute
            Dim SectionNode As XmlNode

            SectionNode = XMLDoc.SelectSingleNode("//" + strSectionName)

            If SectionNode Is Nothing Then
                Throw New InvalidOperationException(strSectionName + " section not found in config file.")
            End If

            'Config standard 
            If strSectionName = "dbSettings" Then
                xmlAttribute = CType(XMLDoc.DocumentElement.SelectSingleNode(strKey), XmlAttribute)
                If Not xmlAttribute Is Nothing Then
                    XMLDoc.DocumentElement.SelectSingleNode(strKey).Value = value
                End If
            Else
                'Config sub key
                Dim ChildNode As XmlElement
                ChildNode = CType(SectionNode.SelectSingleNode(String.Format("add[@key='{0}']", strKey)), XmlElement)

                If ChildNode IsNot Nothing Then
                    ChildNode.SetAttribute("value", value)
                Else
                    ' When the key is missing, a new add element is appended at the end of the
                    ' section, so this method both updates and inserts.
                    ChildNode = XMLDoc.CreateElement("add")
                    ChildNode.SetAttribute("key", strKey)
                    ChildNode.SetAttribute("value", value)

                    SectionNode.AppendChild(ChildNode)
                End If
            End If

            ' getConfigFilePath returns the same path the document was loaded from, so each write
            ' overwrites the file that was read, not just the changed key.
            XMLDoc.Save(getConfigFilePath)
            Return True
        Catch ex As Exception
            Throw
        End Try


    End Function

    Public Function RemoveSetting(ByVal strKey As String, ByVal strSectionName As String) As Boolean
        '*************************************************************************************
        'DESC : Removes the key from the configuration file.
        '*************************************************************************************

        Dim SectionNode As XmlNode

        ' This lookup sits outside the Try block.
        SectionNode = XMLDoc.SelectSingleNode("//" + strSectionName)

        Try
            If SectionNode Is Nothing Then
                ' This exception is not a NullReferenceException, so it passes the Catch below
                ' unchanged.
                Throw New InvalidOperationException(strSectionName + " section not found in config file.")
            End If

            ' When no element has the key, the selection is Nothing, and the resulting
            ' NullReferenceException is turned below into a message that names the key.
            SectionNode.RemoveChild(SectionNode.SelectSingleNode(String.Format("add[@key='{0}']", strKey)))
            XMLDoc.Save(getConfigFilePath)

            Return True
        Catch ex As System.NullReferenceException
            Throw New System.Exception(String.Format("The key {0} does not exist.", strKey), ex)
        End Try
    End Function

    Public Function ReadKeyNodes(ByVal strElementName As String, ByVal strSectionName As String) As XmlNodeList
        '*************************************************************************************
        'DESC : Gets the nodes of the passed key from the configuration file.
        '*************************************************************************************

        Dim SectionNode As XmlNode
        SectionNode = XMLDoc.SelectSingleNode("//" + strSectionName)

        If SectionNode Is Nothing Then
            Throw New InvalidOperationException(strSectionName + " section not found in config file.")
        End If

        Try
            Dim AddNode As XmlNodeList
            ' Every direct add child with this key is returned, so duplicate keys come back
            ' together in one list.
            AddNode = SectionNode.SelectNodes(String.Format("add[@key='{0}']", strElementName))

            If (AddNode IsNot Nothing) Then
                Return AddNode
            Else
                Throw New Exception("No Such Entry")
            End If
        Catch ex As Exception
            Throw
        End Try
        
    End Function

    Private Function LoadConfigDocument() As XmlDocument
        '*************************************************************************************
        'DESC : Loads the configuration file as XML document into memory.
        '*************************************************************************************

        Try
            ' Parsing happens only on the first call; later calls return the cached document
            ' without going back to the file.
            If XMLDoc Is Nothing Then
                XMLDoc = New XmlDocument()
                XMLDoc.Load(ConfigLocation)
                Return XMLDoc
            Else
                Return XMLDoc
            End If
        Catch ex As System.IO.FileNotFoundException
            ' Only a missing file is translated here. Malformed XML or a missing directory
            ' propagates with its own exception type.
            Throw New Exception("No configuration file found.")
        End Try
    End Function


    Private Function getConfigFilePath() As String
        '*************************************************************************************
        'DESC : Retrieves the physical path of the configuration file.
        '*************************************************************************************

        If strConfigPath = String.Empty Then
            ' For example, an application directory of C:\App gives
            ' C:\App\TradEConnect.exe.config.
            Return My.Application.Info.DirectoryPath + "\TradEConnect.exe.config"
        Else
            Return strConfigPath
        End If
    End Function

End Class
