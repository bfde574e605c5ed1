Namespace Global.TradEPermit

    ''' <summary>
    ''' Shared base of the explorers, in-trays, references and reports: a grid of the rows its query gives for the CR
    ''' number (and the user or mailbox where the form asks for them), with the buttons its kind adds.
    ''' By default it lists the TradeNet messages of its message types.
    ''' </summary>
    Public Class frmPermitList
        Inherits Form

        Private mstrDisplayCRNumber As String = ""
        Public Property DisplayCRNumber() As String
            Get
                Return mstrDisplayCRNumber
            End Get
            Set(ByVal Value As String)
                mstrDisplayCRNumber = Value
            End Set
        End Property
        Private mstrDisplayUserID As String = ""
        Public Property DisplayUserID() As String
            Get
                Return mstrDisplayUserID
            End Get
            Set(ByVal Value As String)
                mstrDisplayUserID = Value
            End Set
        End Property
        Private mstrDisplayMailboxID As String = ""
        Public Property DisplayMailboxID() As String
            Get
                Return mstrDisplayMailboxID
            End Get
            Set(ByVal Value As String)
                mstrDisplayMailboxID = Value
            End Set
        End Property
        Private mstrDisplayAccountType As String = ""
        Public Property DisplayAccountType() As String
            Get
                Return mstrDisplayAccountType
            End Get
            Set(ByVal Value As String)
                mstrDisplayAccountType = Value
            End Set
        End Property
        ''' <summary>
        ''' This is read by derived forms. The explorer shows its Duplicate button only when the
        ''' value is "Duplicate".
        ''' </summary>
        Private mstrTaskName As String = ""
        Public Property TaskName() As String
            Get
                Return mstrTaskName
            End Get
            Set(ByVal Value As String)
                mstrTaskName = Value
            End Set
        End Property
        Private mintViewType As Integer
        Public Property ViewType() As Integer
            Get
                Return mintViewType
            End Get
            Set(ByVal Value As Integer)
                mintViewType = Value
            End Set
        End Property
        ''' <summary>
        ''' The message types are joined into the IN list of the message query.
        ''' </summary>
        Protected mstrMessageTypes() As String
        ''' <summary>
        ''' True adds the user filter. Derived forms set these flags before Bind_Controls.
        ''' </summary>
        Protected mblnByUser As Boolean = True
        ''' <summary>
        ''' When True, the rows are filtered on the mailbox of the joined account row.
        ''' </summary>
        Protected mblnByMailbox As Boolean = False
        ''' <summary>A report's own query (@p0 the CR number, @p1 the user ID), in place of the message list.</summary>
        Protected mstrSQL As String = ""
        Protected dgvList As New DataGridView
        Protected pnlButtons As New FlowLayoutPanel

        Public Sub New(ByVal strTitle As String, ByVal ParamArray strMessageTypes() As String)
            Text = strTitle
            mstrMessageTypes = strMessageTypes
            Size = New Size(900, 500)
            StartPosition = FormStartPosition.CenterParent
            dgvList.Dock = DockStyle.Fill
            ' A read-only grid with no new-row line and single full-row selection makes CurrentRow
            ' the one chosen record, which SelectedRow reads.
            dgvList.ReadOnly = True
            dgvList.AllowUserToAddRows = False
            dgvList.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            dgvList.MultiSelect = False
            pnlButtons.Dock = DockStyle.Bottom
            pnlButtons.Height = 36
            pnlButtons.FlowDirection = FlowDirection.RightToLeft
            ' The grid is added first so it is docked last and fills whatever the bottom button
            ' bar leaves.
            Controls.AddRange(New Control() {dgvList, pnlButtons})
            ' Close is added first, so with right-to-left flow it stays rightmost. As CancelButton
            ' it is also clicked by Esc.
            CancelButton = AddButton("&Close", AddressOf Close)
        End Sub

        ''' <summary>
        ''' Each call replaces the data source. GetRows is Overridable, so derived forms decide
        ''' which rows appear.
        ''' </summary>
        Public Sub Bind_Controls()
            dgvList.DataSource = GetRows()
        End Sub

        ''' <summary>The rows listed: the report's query, or the TradeNet messages of this form's message types.</summary>
        Protected Overridable Function GetRows() As DataTable
            ' A report's query is run with only the CR number and the user ID.
            If mstrSQL <> "" Then Return TradEConnectDC.DBHelper.GetDataTable(mstrSQL, DisplayCRNumber, DisplayUserID)
            Dim strSQL As String = "SELECT m.Job_Number, m.Message_Type, m.Message_Status, m.User_ID, a.Mailbox_ID, m.Date_Created, m.Permit_Print_Indicator " & _
                "FROM ttec_ted_trade_net_message m LEFT JOIN ttec_account a ON a.User_ID = m.User_ID " & _
                "WHERE m.CR_Number = @p0 AND m.Message_Type IN ('" & Join(mstrMessageTypes, "','") & "')"
            If mblnByUser Then strSQL &= " AND m.User_ID = @p1"
            ' The account row is LEFT JOINed, so a message with no account row has no Mailbox_ID.
            ' It drops out when this filter is on and stays in otherwise.
            If mblnByMailbox Then strSQL &= " AND a.Mailbox_ID = @p2"
            ' Rows come highest job number first.
            Return TradEConnectDC.DBHelper.GetDataTable(strSQL & " ORDER BY m.Job_Number DESC", DisplayCRNumber, DisplayUserID, DisplayMailboxID)
        End Function

        ''' <summary>
        ''' The button is returned so callers can keep it, as the base does for CancelButton and the
        ''' explorer does for Duplicate. Buttons appear right to left in the order they are added.
        ''' </summary>
        Protected Function AddButton(ByVal strText As String, ByVal objHandler As EventHandler) As Button
            Dim btnNew As New Button
            btnNew.Text = strText
            btnNew.AutoSize = True
            AddHandler btnNew.Click, objHandler
            pnlButtons.Controls.Add(btnNew)
            Return btnNew
        End Function

        ''' <summary>The chosen row, or Nothing.</summary>
        Public ReadOnly Property SelectedRow() As DataRow
            Get
                If dgvList.CurrentRow Is Nothing Then Return Nothing
                ' The grid is bound to a DataTable, so each bound item is a DataRowView. The cast
                ' recovers the underlying row, whose columns are the query's.
                Return CType(dgvList.CurrentRow.DataBoundItem, DataRowView).Row
            End Get
        End Property
    End Class
End Namespace
