Imports System.Reflection

Namespace Global.TradEPermit

    ''' <summary>
    ''' Shared base of the declaration, amendment, refund and cancellation forms: shows the TradEPermit.UC object it
    ''' is handed as a tree of its parts (header, summary, lists ...) beside a grid of the chosen part's fields, and
    ''' saves it through the object's own Save (a "New" record is written under its job number, an "Edit" one updated).
    ''' </summary>
    Public Class frmPermitDeclaration
        Inherits Form

        ''' <summary>
        ''' This is the part object that is shown and saved. It is typed Object, so Save and the
        ''' part properties are reached by late binding, resolved at run time.
        ''' </summary>
        Protected mobjDeclaration As Object
        Protected tvParts As New TreeView
        Protected pgFields As New PropertyGrid
        ''' <summary>
        ''' These buttons are declared WithEvents so that the Handles clauses on btnSave_Click and
        ''' btnClose_Click bind to them.
        ''' </summary>
        Protected WithEvents btnSave As New Button
        Protected WithEvents btnClose As New Button

        Public Sub New(ByVal objDeclaration As Object)
            mobjDeclaration = objDeclaration
            Size = New Size(900, 600)
            StartPosition = FormStartPosition.CenterParent
            tvParts.Dock = DockStyle.Left
            tvParts.Width = 260
            tvParts.HideSelection = False
            pgFields.Dock = DockStyle.Fill
            Dim pnlButtons As New FlowLayoutPanel
            pnlButtons.Dock = DockStyle.Bottom
            pnlButtons.Height = 36
            pnlButtons.FlowDirection = FlowDirection.RightToLeft
            btnClose.Text = "&Close"
            btnSave.Text = "&Save"
            ' With right-to-left flow, the first button added sits rightmost, so Close appears to
            ' the right of Save.
            pnlButtons.Controls.AddRange(New Control() {btnClose, btnSave})
            ' Docked controls are laid out from the last one added back to the first. The button
            ' bar takes the bottom, the tree takes the left of what remains, and the grid, added
            ' first, fills the rest. Reordering this array changes the layout.
            Controls.AddRange(New Control() {pgFields, tvParts, pnlButtons})
            AddHandler tvParts.AfterSelect, AddressOf tvParts_AfterSelect
            ' The Esc key clicks Close.
            CancelButton = btnClose
        End Sub

        ''' <summary>
        ''' Each part node's Tag holds the object it stands for, so selecting a node shows that
        ''' object's fields in the grid. List heading nodes get no Tag, so selecting one empties the
        ''' grid.
        ''' </summary>
        Private Sub tvParts_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs)
            pgFields.SelectedObject = e.Node.Tag
        End Sub

        ''' <summary>
        ''' The caller sets this to "New" or "Edit". Here it only feeds the title and the audit
        ''' text, and it becomes "Edit" after a successful save.
        ''' </summary>
        Private mstrRecordType As String = ""
        Public Property RecordType() As String
            Get
                Return mstrRecordType
            End Get
            Set(ByVal Value As String)
                mstrRecordType = Value
            End Set
        End Property
        ''' <summary>
        ''' CRNumber and UserID go into the audit trail entry written on save.
        ''' </summary>
        Private mstrCRNumber As String = ""
        Public Property CRNumber() As String
            Get
                Return mstrCRNumber
            End Get
            Set(ByVal Value As String)
                mstrCRNumber = Value
            End Set
        End Property
        Private mstrUserID As String = ""
        Public Property UserID() As String
            Get
                Return mstrUserID
            End Get
            Set(ByVal Value As String)
                mstrUserID = Value
            End Set
        End Property
        Private mstrMailboxID As String = ""
        Public Property MailboxID() As String
            Get
                Return mstrMailboxID
            End Get
            Set(ByVal Value As String)
                mstrMailboxID = Value
            End Set
        End Property
        Private mstrMessageType As String = ""
        Public Property MessageType() As String
            Get
                Return mstrMessageType
            End Get
            Set(ByVal Value As String)
                mstrMessageType = Value
            End Set
        End Property
        Private mstrUpdateType As String = ""
        Public Property UpdateType() As String
            Get
                Return mstrUpdateType
            End Get
            Set(ByVal Value As String)
                mstrUpdateType = Value
            End Set
        End Property

        ''' <summary>
        ''' Call this only after the caller has set the properties above, because the title is built
        ''' from them. Call it before ShowDialog. For example, MessageType M, an empty UpdateType,
        ''' RecordType Edit and an InPayment object give the title "M  Edit - InPayment". Trim
        ''' removes only the outer spaces, so the inner double space stays.
        ''' </summary>
        Public Sub Bind_Controls()
            Text = Trim(MessageType & " " & UpdateType & " " & RecordType) & " - " & mobjDeclaration.GetType().Name
            ' Clearing first lets Bind_Controls run again without duplicating the tree.
            tvParts.Nodes.Clear()
            tvParts.Nodes.Add(NewPartNode(mobjDeclaration.GetType().Name, mobjDeclaration, 0))
            tvParts.ExpandAll()
            tvParts.SelectedNode = tvParts.Nodes(0)
            ' The root is also set directly, so the grid shows the whole object whether or not the
            ' selection above raised AfterSelect.
            pgFields.SelectedObject = mobjDeclaration
        End Sub

        ''' <summary>One node per part: the object's own object-valued properties and the entries of its lists.</summary>
        Private Function NewPartNode(ByVal strName As String, ByVal objPart As Object, ByVal intDepth As Integer) As TreeNode
            ' The root is built at depth 0. A part reached at depth 5 keeps its node but gets no
            ' children, which bounds the recursion even when parts refer to one another.
            Dim objNode As New TreeNode(strName)
            objNode.Tag = objPart
            If intDepth > 4 Then Return objNode
            For Each objProperty As PropertyInfo In objPart.GetType().GetProperties()
                ' Indexed properties, strings and value types are fields that the grid shows, not
                ' parts, so they get no node.
                If objProperty.GetIndexParameters().Length > 0 OrElse objProperty.PropertyType Is GetType(String) OrElse _
                   Not objProperty.PropertyType.IsClass Then Continue For
                Dim objValue As Object = objProperty.GetValue(objPart, Nothing)
                If objValue Is Nothing Then Continue For
                ' A list becomes a heading node "Name (count)" with one child per entry. For
                ' example, a property Items holding two entries gives "Items (2)" with "Items 1"
                ' and "Items 2". Entries are walked whatever their type.
                If TypeOf objValue Is IList Then
                    Dim objListNode As New TreeNode(objProperty.Name & " (" & CType(objValue, IList).Count & ")")
                    For intIndex As Integer = 0 To CType(objValue, IList).Count - 1
                        objListNode.Nodes.Add(NewPartNode(objProperty.Name & " " & (intIndex + 1), CType(objValue, IList)(intIndex), intDepth + 1))
                    Next
                    objNode.Nodes.Add(objListNode)
                ElseIf objValue.GetType().Namespace = "TradEPermit.UC" Then
                    objNode.Nodes.Add(NewPartNode(objProperty.Name, objValue, intDepth + 1))
                End If
            Next
            Return objNode
        End Function

        ''' <summary>
        ''' This is Overridable so a derived form can replace how the object is stored. The base
        ''' calls the object's own Save late-bound, so an object without a Save method fails at run
        ''' time.
        ''' </summary>
        Protected Overridable Sub SaveDeclaration()
            mobjDeclaration.Save()
        End Sub

        Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
            Try
                ' The audit entry is written only after SaveDeclaration returns. If the save
                ' throws, no audit entry is written and DialogResult stays unset, so the form
                ' stays open.
                SaveDeclaration()
                Dim objReports As New CalnoRix.Reports.Reports
                ' For example, MessageType M, UpdateType "Refund" and RecordType "New" give "Saved
                ' M Refund : New". With an empty UpdateType, Trim drops the trailing space and the
                ' text is "Saved M : New".
                objReports.Write_Audit_Trail(CRNumber, UserID, MessageType, "Saved " & Trim(MessageType & " " & UpdateType) & " : " & RecordType)
                RecordType = "Edit"
                ' Setting DialogResult on a form shown with ShowDialog closes it and returns OK to
                ' the caller.
                DialogResult = DialogResult.OK
            Catch ex As Exception
                ' If the save succeeded but the audit write failed, the record is stored, yet this
                ' message still shows and the form stays open.
                MessageBox.Show("TradEConnect Error: " & ex.Message & ". Error has been logged", Text)
                TradEConnectDC.ErrorDatabase.LogException(ex)
            End Try
        End Sub

        Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click
            Close()
        End Sub
    End Class
End Namespace
