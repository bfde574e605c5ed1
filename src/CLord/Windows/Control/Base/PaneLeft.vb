Imports System.Xml

Namespace Global.CLord.Windows.Control.Base

    ''' <summary>
    ''' The left pane: a tree built from a menu XML document. Every attribute the XPath filter selects becomes a
    ''' node with the attribute's value as its text, under the node of its element's nearest selected ancestor;
    ''' nodes take the images of the image list in document order.
    ''' </summary>
    Public Class PaneLeft
        Inherits UserControl

        Private WithEvents mtvMenu As New TreeView
        Private mstrXPathFilter As String = "@id"

        Public Sub New()
            mtvMenu.Dock = DockStyle.Fill
            mtvMenu.HideSelection = False
            Controls.Add(mtvMenu)
        End Sub

        Public WriteOnly Property TreeView_ImageList() As ImageList
            Set(ByVal value As ImageList)
                mtvMenu.ImageList = value
            End Set
        End Property

        Public WriteOnly Property TreeView_XPathFilter() As String
            Set(ByVal value As String)
                mstrXPathFilter = value
            End Set
        End Property

        Public ReadOnly Property TreeView_Object() As TreeView
            Get
                Return mtvMenu
            End Get
        End Property

        Public Sub TreeView_Load(ByVal objDocument As XmlDocument)
            Dim objNodes As New Dictionary(Of XmlNode, TreeNode)
            Dim intImage As Integer = 0
            mtvMenu.BeginUpdate()
            mtvMenu.Nodes.Clear()
            For Each objAttribute As XmlAttribute In objDocument.SelectNodes("//" & mstrXPathFilter)
                Dim objElement As XmlElement = objAttribute.OwnerElement
                Dim objNode As New TreeNode(objAttribute.Value)
                If mtvMenu.ImageList IsNot Nothing AndAlso intImage < mtvMenu.ImageList.Images.Count Then
                    objNode.ImageIndex = intImage
                    objNode.SelectedImageIndex = intImage
                End If
                intImage += 1
                Dim objParent As XmlNode = objElement.ParentNode
                While objParent IsNot Nothing AndAlso Not objNodes.ContainsKey(objParent)
                    objParent = objParent.ParentNode
                End While
                If objParent Is Nothing Then
                    mtvMenu.Nodes.Add(objNode)
                Else
                    objNodes(objParent).Nodes.Add(objNode)
                End If
                objNodes(objElement) = objNode
            Next
            mtvMenu.EndUpdate()
        End Sub

        Public Sub TreeView_ExpandAll()
            mtvMenu.ExpandAll()
            If mtvMenu.Nodes.Count > 0 Then mtvMenu.TopNode = mtvMenu.Nodes(0)
        End Sub
    End Class
End Namespace
