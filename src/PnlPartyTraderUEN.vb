' Shows party/trader records from the shared UENPartyTraderMgr in a 34-column list view, with add,
' edit, delete, print and right-click menu actions. LoadList and LoadCRPartyTraderXML each take a
' fresh manager through GetInstance and rebuild every row, and each row's Tag holds the record's
' InhouseShortCode, which is the key used for manager lookups. Add and Edit open frmUENPartyTrader
' modally on a record held in a WithEvents field, and that record's ObjectChanged events pass
' through ObjectHasChange to add or rewrite rows. Printing rewrites the list and writes the
' records to PartyTrader.xml in the database directory before the report viewer opens, and
' LoadCRPartyTraderReport builds a two-table DataSet from the same manager. Delete removes the
' record from storage, from the manager and from the list, in that order.
Imports TradEConnectUC
Public Class PnlPartyTraderUEN
    Inherits CalnoRix.Windows.Control.Base.PaneRight

#Region " Member Variables "

    ''' <summary>
    ''' The record being edited. Because the field is declared WithEvents, each assignment in
    ''' btnAdd_Click, EditButton_Click or the PartyTrader setter moves the ObjectChanged
    ''' subscription to the new object. Only the most recently assigned record can therefore feed
    ''' ObjectHasChange.
    ''' </summary>
    Dim WithEvents mobjPartyTrader As TradEConnectUC.UENPartyTrader
    ''' <summary>
    ''' A keyed collection that enumerates as DictionaryEntry pairs whose Value is a UENPartyTrader.
    ''' Item and Remove take the InhouseShortCode kept in each row's Tag. LoadList,
    ''' LoadCRPartyTraderXML and LoadCRPartyTraderReport overwrite it with GetInstance, so a value
    ''' supplied through PartyTraderMgr lasts only until one of them runs.
    ''' </summary>
    Dim mobjPartyTraderMgr As UENPartyTraderMgr
    ''' <summary>
    ''' The edit form that is currently open. It is declared WithEvents so that its Closed event can
    ''' clear this reference.
    ''' </summary>
    Dim WithEvents mfrmPartyTrader As UENPartyTrader.frmUENPartyTrader

#End Region

    ''' <summary>
    ''' Builds the designer controls first, because the handler wiring below needs btnAdd to exist.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ' btnAdd_Click is an override without a Handles clause, so the Add button is wired to it
        ' here at run time.
        AddHandler btnAdd.Click, AddressOf btnAdd_Click
    End Sub

#Region " MainButton Click "
    ''' <summary>
    ''' ObjectHasChange sets this to True in its failure path, and nothing in this class sets it
    ''' back to False.
    ''' </summary>
    Private mbolItemExisted As Boolean = False
    ''' <summary>
    ''' The bar that LoadList steps through. Until MainProgressBar supplies another one, LoadList
    ''' drives the ProgressBar created by this initializer.
    ''' </summary>
    Private mobjProgressBar As New ProgressBar
    ''' <summary>
    ''' The index argument has the same name as the field and hides it inside the property, so Me is
    ''' what makes the assignment reach the field. The argument itself is ignored. Assigning through
    ''' this property also rebinds the WithEvents ObjectChanged handler.
    ''' </summary>
    Default Public WriteOnly Property PartyTrader(ByVal mobjPartyTrader As TradEConnectUC.UENPartyTrader) As TradEConnectUC.UENPartyTrader
        Set(ByVal Value As TradEConnectUC.UENPartyTrader)
            Me.mobjPartyTrader = Value
        End Set
    End Property

    ''' <summary>
    ''' As with PartyTrader, the argument hides the field and is ignored, and Me is what targets the
    ''' field. DeleteButton_Click, EditButton_Click and ObjectHasChange use the value until the next
    ''' GetInstance call replaces it.
    ''' </summary>
    Public WriteOnly Property PartyTraderMgr(ByVal mobjPartyTraderMgr As UENPartyTraderMgr) As UENPartyTraderMgr
        Set(ByVal Value As UENPartyTraderMgr)
            Me.mobjPartyTraderMgr = Value
        End Set
    End Property
    ''' <summary>
    ''' Replaces the bar that LoadList shows, steps and hides, so the caller can supply a bar that
    ''' is already on its own form.
    ''' </summary>
    Public WriteOnly Property MainProgressBar() As System.Windows.Forms.ProgressBar
        Set(ByVal value As System.Windows.Forms.ProgressBar)
            mobjProgressBar = value
        End Set
    End Property
#End Region

#Region " Toolbar and Menu Handles "
    ''' <summary>
    ''' Reuses the Add button's path, passing btnAdd as the sender, so the menu item and the button
    ''' behave the same.
    ''' </summary>
    Private Sub AddNewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddNewToolStripMenuItem.Click
        Me.btnAdd_Click(Me.btnAdd, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Sends the menu Edit through EditButton_Click, which does nothing when no row is selected.
    ''' </summary>
    Private Sub EditToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditToolStripMenuItem.Click
        Me.EditButton_Click(Me.btnEdit, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Deletes only the first selected row, even when several rows are selected. The steps run in
    ''' order: storage, then manager, then list row, then caption. An exception from Delete
    ''' therefore skips the later steps and leaves the manager and the list unchanged.
    ''' </summary>
    Protected Overrides Sub DeleteButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If Me.lvList.SelectedItems.Count > 0 Then
                Dim mobjPartyTrader As TradEConnectUC.UENPartyTrader
                Dim result As DialogResult
                ' The row's Tag holds the InhouseShortCode, which is the key the manager's Item
                ' expects.
                mobjPartyTrader = Me.mobjPartyTraderMgr.Item(Me.lvList.SelectedItems(0).Tag)
                result = MessageBox.Show("Do you want to delete the '" + mobjPartyTrader.InhouseShortCode + "' Party?", "Confirm Delete", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If result = Windows.Forms.DialogResult.Yes Then
                    ' Runs before the in-memory removal, so a failed delete keeps the row visible
                    ' and the record in the manager.
                    mobjPartyTrader.Delete()
                    ' The manager is keyed by InhouseShortCode, the same value the row's Tag
                    ' carries.
                    Me.mobjPartyTraderMgr.Remove(CType(mobjPartyTrader.InhouseShortCode, Object))
                    Me.lvList.SelectedItems(0).Remove()
                    ' StrDup(99, " ") inserts 99 spaces to push the count to the right of the
                    ' caption. The count is read after Remove, so a list of 12 records shows 11.
                    Me.PaneCaption2.Caption = "Party/Trader Profile |" & StrDup(99, " ") & "Total Record Found : " & mobjPartyTraderMgr.Count()
                End If
            End If
        Catch appException As Exception
            ' Every failure is shown to the user and written to the error database. The local
            ' no-prompt log entry is made only when the current Windows user is in the
            ' Administrator role.
            MessageBox.Show("TradEConnect Error: " + appException.Message + ". Error has been logged", "Party Trader Code Panel")
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRix.Utilities.CalnoRixExceptionEvent.LogNoPrompt(appException)
            End If
            TradEConnectDC.ErrorDatabase.LogException(appException)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the menu Delete through the same confirmation and removal path as the Delete button.
    ''' </summary>
    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        Me.DeleteButton_Click(Me.btnDelete, EventArgs.Empty)
    End Sub

    Private Sub btnFilters_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFilters.Click
    End Sub

    ''' <summary>
    ''' Writes PartyTrader.xml and reloads the list before the report viewer opens. The viewer is
    ''' shown maximized and modally, then disposed once ShowDialog returns.
    ''' </summary>
    Private Sub btnPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        LoadCRPartyTraderXML()
        Dim mfrmReportsViewer As New CalnoRix.Windows.Control.Base.frmReportViewer("Party", False)
        mfrmReportsViewer.WindowState = FormWindowState.Maximized
        mfrmReportsViewer.ShowDialog()
        mfrmReportsViewer.Dispose()
        mfrmReportsViewer = Nothing
    End Sub

    ''' <summary>
    ''' Opens ContextMenuStrip1 at the click point on a right-click. The point is the list's
    ''' DisplayRectangle origin plus the mouse offset, so a click at (40, 15) with an origin of (0,
    ''' 0) shows the menu at (40, 15) in lvList coordinates.
    ''' </summary>
    Private Sub lvList_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvList.MouseClick
        If Me.lvList.Items.Count = -1 Then Return
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim location As System.Drawing.Point = Me.lvList.DisplayRectangle.Location
            location.X += e.X
            location.Y += e.Y
            Me.ContextMenuStrip1.Show(Me.lvList, location)
        End If
    End Sub

#End Region

#Region " Public Methods "
    ''' <summary>
    ''' Sets both captions, disables the Duplicate and Filters buttons, and returns the plain title
    ''' through the ByRef argument for the caller to use.
    ''' </summary>
    Public Sub LoadTitle(ByRef mstrCaption As String)
        Me.btnDuplicate.Enabled = False
        Me.btnFilters.Enabled = False
        Me.PaneCaption1.Caption = "Maintenance" & " - " & "Party/Trader Profile"
        Me.PaneCaption2.Caption = "Party/Trader Profile"
        mstrCaption = "Party/Trader Profile"
        ' Calls GetInstanceRefresh on the shared manager, while the loaders below read the manager
        ' through GetInstance.
        UENPartyTraderMgr.GetInstanceRefresh()
    End Sub
    Public Sub LoadList()
        Try
            ' The bar starts at 0 and gains 1 per record up to a Maximum equal to the record
            ' count. With 250 records it is full after the 250th PerformStep.
            mobjProgressBar.Visible = True
            mobjProgressBar.Step = 1
            mobjProgressBar.Value = 0
            Me.lvList.AllowColumnReorder = True
            ' Sorting is turned off so that AddRange keeps the manager's enumeration order. The
            ' ColumnClick call after loading then applies the list's ordering.
            Me.lvList.Sorting = SortOrder.None

            With Me.lvList
                ' Columns are added only on the first load. Their order must match SubItems
                ' indices 1 to 33 here, in LoadCRPartyTraderXML and in ObjectHasChange, because
                ' the Update case writes by index.
                If .Columns.Count = 0 Then
                    .Columns.Add("Inhouse/Short Code", 120, HorizontalAlignment.Left)
                    .Columns.Add("CR Number", 120, HorizontalAlignment.Left)
                    .Columns.Add("Name 1", 200, HorizontalAlignment.Left)
                    .Columns.Add("Name 2", 200, HorizontalAlignment.Left)
                    .Columns.Add("Name 3", 200, HorizontalAlignment.Left)
                    .Columns.Add("Address 1", 200, HorizontalAlignment.Left)
                    .Columns.Add("Address 2", 200, HorizontalAlignment.Left)
                    .Columns.Add("Address 3", 200, HorizontalAlignment.Left)
                    .Columns.Add("ME Indicator", 80, HorizontalAlignment.Left)
                    .Columns.Add("BG Indicator", 80, HorizontalAlignment.Left)
                    .Columns.Add("IBG Indicator", 80, HorizontalAlignment.Left)
                    .Columns.Add("Sea Carrier Indicator", 80, HorizontalAlignment.Left)
                    .Columns.Add("Air Carrier Indicator", 80, HorizontalAlignment.Left)
                    .Columns.Add("Consignee Indicator", 80, HorizontalAlignment.Left)
                    .Columns.Add("Importer Indicator", 80, HorizontalAlignment.Left)
                    .Columns.Add("Exporter Indicator", 80, HorizontalAlignment.Left)
                    .Columns.Add("Supplier/Manufacturer Indicator", 80, HorizontalAlignment.Left)
                    .Columns.Add("Claimant Indicator", 80, HorizontalAlignment.Left)
                    .Columns.Add("End User Indicator", 80, HorizontalAlignment.Left)
                    .Columns.Add("Freight Forwarder Indicator", 80, HorizontalAlignment.Left)
                    .Columns.Add("Supplier/Importer Relationship", 100, HorizontalAlignment.Left)
                    .Columns.Add("Supplier/Manufacturer Code", 80, HorizontalAlignment.Left)
                    .Columns.Add("Contact Person Title", 150, HorizontalAlignment.Left)
                    .Columns.Add("Contact Person Name 1", 300, HorizontalAlignment.Left)
                    .Columns.Add("Contact Person Name 2", 300, HorizontalAlignment.Left)
                    .Columns.Add("Contact Person Name 3", 300, HorizontalAlignment.Left)
                    .Columns.Add("Contact Person Nationality", 150, HorizontalAlignment.Left)
                    .Columns.Add("Contact Person IC Number", 150, HorizontalAlignment.Left)
                    .Columns.Add("Contact Person Telephone Number", 300, HorizontalAlignment.Left)
                    .Columns.Add("Contact Person Handphone Number", 300, HorizontalAlignment.Left)
                    .Columns.Add("Contact Person Fax Number", 300, HorizontalAlignment.Left)
                    .Columns.Add("Contact Person Mailbox", 250, HorizontalAlignment.Left)
                    .Columns.Add("Contact Person Email", 250, HorizontalAlignment.Left)
                    .Columns.Add("Remarks", 400, HorizontalAlignment.Left)
                End If
            End With

            ' Clears old rows so that reloading does not duplicate entries.
            Me.lvList.Items.Clear()
            ' Takes the manager again, replacing any instance set through PartyTraderMgr.
            Me.mobjPartyTraderMgr = UENPartyTraderMgr.GetInstance

            mobjProgressBar.Maximum = CType(mobjPartyTraderMgr.Count(), System.Int32)

            Dim lvItemLead As ListViewItem()
            ' Sizes the array to exactly one slot per record. With 0 records, ReDim(-1) gives an
            ' empty array and AddRange adds nothing.
            ReDim lvItemLead(mobjPartyTraderMgr.Count - 1)
            Dim cntLoop1 As Integer = 0
            Dim objPairPartyTrader As DictionaryEntry
            Dim mobjPartyTrader As TradEConnectUC.UENPartyTrader

            ' Each DictionaryEntry's Value is cast to UENPartyTrader, and cntLoop1 tracks the
            ' array slot.
            For Each objPairPartyTrader In mobjPartyTraderMgr
                mobjPartyTrader = CType(objPairPartyTrader.Value, TradEConnectUC.UENPartyTrader)
                ' The first column shows the record's ToString text. The Tag keeps the
                ' InhouseShortCode that Delete and Edit use to look the record up.
                lvItemLead(cntLoop1) = New ListViewItem(mobjPartyTrader.ToString)
                lvItemLead(cntLoop1).Tag = mobjPartyTrader.InhouseShortCode
                ' A new item already holds subitem 0, its own text, so inserting at 1, 2, 3 and so
                ' on in turn adds each value at the end, in column order. CStr turns each property
                ' into display text.
                lvItemLead(cntLoop1).SubItems.Insert(1, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.CompanyCRNumber)))
                lvItemLead(cntLoop1).SubItems.Insert(2, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.CompanyName1)))
                lvItemLead(cntLoop1).SubItems.Insert(3, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.CompanyName2)))
                lvItemLead(cntLoop1).SubItems.Insert(4, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.CompanyName3)))
                lvItemLead(cntLoop1).SubItems.Insert(5, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.CompanyAddress1)))
                lvItemLead(cntLoop1).SubItems.Insert(6, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.CompanyAddress2)))
                lvItemLead(cntLoop1).SubItems.Insert(7, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.CompanyAddress3)))
                lvItemLead(cntLoop1).SubItems.Insert(8, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.MeIndicator)))
                lvItemLead(cntLoop1).SubItems.Insert(9, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.BGIndicator)))
                lvItemLead(cntLoop1).SubItems.Insert(10, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.InterBankGiroIndicator)))
                lvItemLead(cntLoop1).SubItems.Insert(11, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.SeaCarrierIndicator)))
                lvItemLead(cntLoop1).SubItems.Insert(12, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.AirCarrierIndicator)))
                lvItemLead(cntLoop1).SubItems.Insert(13, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.ConsigneeIndicator)))
                lvItemLead(cntLoop1).SubItems.Insert(14, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.ImporterIndicator)))
                lvItemLead(cntLoop1).SubItems.Insert(15, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.ExporterIndicator)))
                lvItemLead(cntLoop1).SubItems.Insert(16, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.SupplierManufacturerIndicator)))
                lvItemLead(cntLoop1).SubItems.Insert(17, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.ClaimantIndicator)))
                lvItemLead(cntLoop1).SubItems.Insert(18, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.EndUserIndicator)))
                lvItemLead(cntLoop1).SubItems.Insert(19, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.FreightForwarderIndicator)))
                lvItemLead(cntLoop1).SubItems.Insert(20, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.SupplierImporterRelationship)))
                lvItemLead(cntLoop1).SubItems.Insert(21, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.SupplierManufacturerCode)))
                lvItemLead(cntLoop1).SubItems.Insert(22, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.ContactPersonTitle)))
                lvItemLead(cntLoop1).SubItems.Insert(23, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.ContactPersonName1)))
                lvItemLead(cntLoop1).SubItems.Insert(24, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.ContactPersonName2)))
                lvItemLead(cntLoop1).SubItems.Insert(25, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.ContactPersonName3)))
                lvItemLead(cntLoop1).SubItems.Insert(26, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.ContactPersonNationality)))
                lvItemLead(cntLoop1).SubItems.Insert(27, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.ContactPersonICNumber)))
                lvItemLead(cntLoop1).SubItems.Insert(28, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.ContactPersonTelephoneNumber)))
                lvItemLead(cntLoop1).SubItems.Insert(29, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.ContactPersonHandphoneNumber)))
                lvItemLead(cntLoop1).SubItems.Insert(30, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.ContactPersonFaxNumber)))
                lvItemLead(cntLoop1).SubItems.Insert(31, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.ContactPersonMailbox)))
                lvItemLead(cntLoop1).SubItems.Insert(32, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.ContactPersonEmail)))
                lvItemLead(cntLoop1).SubItems.Insert(33, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.Remarks)))
                cntLoop1 += 1

                ' One step per record keeps the bar's Value equal to the number of rows built so
                ' far.
                mobjProgressBar.PerformStep()
            Next


            ' BeginUpdate and EndUpdate stop the list from redrawing while the whole array is
            ' added in one call.
            Me.lvList.BeginUpdate()
            Me.lvList.Items.AddRange(lvItemLead)

            Me.lvList.EndUpdate()

            ' Calls the lvList_ColumnClick handler as if column 0 had been clicked, so its
            ' ordering runs on the freshly loaded rows.
            Dim objcea As New ColumnClickEventArgs(0)
            lvList_ColumnClick(lvList, objcea)
            mobjProgressBar.Visible = False
            Me.lvList.Focus()
            ' Caption format is the same as in DeleteButton_Click and ObjectHasChange, so the
            ' count stays comparable after each change.
            Me.PaneCaption2.Caption = "Party/Trader Profile |" & StrDup(99, " ") & "Total Record Found : " & mobjPartyTraderMgr.Count()
        Catch appException As Exception
            ' Hides the bar on failure as well, so a half-filled bar does not stay on screen.
            mobjProgressBar.Visible = False
            MessageBox.Show("TradEConnect Error: " + appException.Message + ". Error has been logged", "UEN Party Trader Code Panel")
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRix.Utilities.CalnoRixExceptionEvent.LogNoPrompt(appException)
            End If
            TradEConnectDC.ErrorDatabase.LogException(appException)
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the list exactly as LoadList does and, in the same pass, appends one PartyTrader
    ''' element per record to an XML string, then writes it to PartyTrader.xml. Unlike LoadList, it
    ''' leaves the progress bar, the ColumnClick ordering and the caption untouched.
    ''' </summary>
    Public Sub LoadCRPartyTraderXML()
        Dim mstrFileName As String
        Dim strXML As New System.Text.StringBuilder
        ' Opens the root element with its namespaces. dateTime uses the invariant-culture pattern
        ' yyyyMMddHHmm, so a time of 14:05 ends in "1405". instanceIdentifier is always 0.
        strXML.Append("<?xml version=""1.0"" encoding=""UTF-8""?><NewTradenetDeclaration xmlns=""urn:crimsonlogic:tn:schema:xsd:NewTradenetDeclaration"" xmlns:cbc=""urn:crimsonlogic:tn:schema:xsd:CommonBasicComponents-2"" xmlns:cac=""urn:crimsonlogic:tn:schema:xsd:CommonAggregateComponents-2"" xmlns:inp=""urn:crimsonlogic:tn:schema:xsd:InNonPayment"" xmlns:ipt=""urn:crimsonlogic:tn:schema:xsd:InPayment"" xmlns:out=""urn:crimsonlogic:tn:schema:xsd:OutwardDeclaration"" xmlns:tnp=""urn:crimsonlogic:tn:schema:xsd:TranshipmentMovement"" xmlns:coo=""urn:crimsonlogic:tn:schema:xsd:CertificateOfOrigin"" dateTime=""" & DateTime.Now.ToString("yyyyMMddHHmm", System.Globalization.CultureInfo.InvariantCulture) & """ instanceIdentifier=""" & 0 & """>")
        ' The InboundMessage wrapper is closed at the end together with the root, outside the Try.
        strXML.Append("<InboundMessage>")
        Dim strTranslate As String
        Dim objSw As System.IO.StreamWriter
        ' If an exception stops the loop, the catch reports it and execution continues past End
        ' Try. The file is then still written, holding the elements built so far and the closing
        ' tags.
        Try


            Me.lvList.AllowColumnReorder = True
            Me.lvList.Sorting = SortOrder.None
            With Me.lvList
                ' Same 34 columns as LoadList, added only when the list has none.
                If .Columns.Count = 0 Then
                    .Columns.Add("Inhouse/Short Code", 120, HorizontalAlignment.Left)
                    .Columns.Add("CR Number", 120, HorizontalAlignment.Left)
                    .Columns.Add("Name 1", 200, HorizontalAlignment.Left)
                    .Columns.Add("Name 2", 200, HorizontalAlignment.Left)
                    .Columns.Add("Name 3", 200, HorizontalAlignment.Left)
                    .Columns.Add("Address 1", 200, HorizontalAlignment.Left)
                    .Columns.Add("Address 2", 200, HorizontalAlignment.Left)
                    .Columns.Add("Address 3", 200, HorizontalAlignment.Left)
                    .Columns.Add("ME Indicator", 80, HorizontalAlignment.Left)
                    .Columns.Add("BG Indicator", 80, HorizontalAlignment.Left)
                    .Columns.Add("IBG Indicator", 80, HorizontalAlignment.Left)
                    .Columns.Add("Sea Carrier Indicator", 80, HorizontalAlignment.Left)
                    .Columns.Add("Air Carrier Indicator", 80, HorizontalAlignment.Left)
                    .Columns.Add("Consignee Indicator", 80, HorizontalAlignment.Left)
                    .Columns.Add("Importer Indicator", 80, HorizontalAlignment.Left)
                    .Columns.Add("Exporter Indicator", 80, HorizontalAlignment.Left)
                    .Columns.Add("Supplier/Manufacturer Indicator", 80, HorizontalAlignment.Left)
                    .Columns.Add("Claimant Indicator", 80, HorizontalAlignment.Left)
                    .Columns.Add("End User Indicator", 80, HorizontalAlignment.Left)
                    .Columns.Add("Freight Forwarder Indicator", 80, HorizontalAlignment.Left)
                    .Columns.Add("Supplier/Importer Relationship", 100, HorizontalAlignment.Left)
                    .Columns.Add("Supplier/Manufacturer Code", 80, HorizontalAlignment.Left)
                    .Columns.Add("Contact Person Title", 150, HorizontalAlignment.Left)
                    .Columns.Add("Contact Person Name 1", 300, HorizontalAlignment.Left)
                    .Columns.Add("Contact Person Name 2", 300, HorizontalAlignment.Left)
                    .Columns.Add("Contact Person Name 3", 300, HorizontalAlignment.Left)
                    .Columns.Add("Contact Person Nationality", 150, HorizontalAlignment.Left)
                    .Columns.Add("Contact Person IC Number", 150, HorizontalAlignment.Left)
                    .Columns.Add("Contact Person Telephone Number", 300, HorizontalAlignment.Left)
                    .Columns.Add("Contact Person Handphone Number", 300, HorizontalAlignment.Left)
                    .Columns.Add("Contact Person Fax Number", 300, HorizontalAlignment.Left)
                    .Columns.Add("Contact Person Mailbox", 250, HorizontalAlignment.Left)
                    .Columns.Add("Contact Person Email", 250, HorizontalAlignment.Left)
                    .Columns.Add("Remarks", 400, HorizontalAlignment.Left)
                End If
            End With

            Me.lvList.Items.Clear()
            ' Fresh manager, so the file and the list reflect the same set of records.
            Me.mobjPartyTraderMgr = UENPartyTraderMgr.GetInstance

            Dim lvItemLead As ListViewItem()
            ReDim lvItemLead(mobjPartyTraderMgr.Count - 1)
            Dim cntLoop1 As Integer = 0
            Dim objPairPartyTrader As DictionaryEntry
            Dim mobjPartyTrader As TradEConnectUC.UENPartyTrader

            Me.lvList.Sorting = SortOrder.None
            For Each objPairPartyTrader In mobjPartyTraderMgr
                ' Each record produces one element. Its children, in order, are CR number, three
                ' company names, three addresses, contact title, three contact names, nationality,
                ' IC, telephone, handphone, fax, mailbox and email. Indicators, relationship,
                ' supplier code and remarks appear only in the list.
                strXML.Append("<PartyTrader>")
                mobjPartyTrader = CType(objPairPartyTrader.Value, TradEConnectUC.UENPartyTrader)
                lvItemLead(cntLoop1) = New ListViewItem(mobjPartyTrader.ToString)

                lvItemLead(cntLoop1).Tag = mobjPartyTrader.InhouseShortCode
                lvItemLead(cntLoop1).SubItems.Insert(1, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.CompanyCRNumber)))
                ' SecurityElement.Escape replaces the five XML special characters. Unlike the name
                ' and address fields below, this value is not trimmed.
                strXML.Append("<cbc:CompanyCRNumber>" & System.Security.SecurityElement.Escape(CStr(mobjPartyTrader.CompanyCRNumber)) & "</cbc:CompanyCRNumber>")
                lvItemLead(cntLoop1).SubItems.Insert(2, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.CompanyName1)))
                ' Len returns 0 for both an empty string and Nothing, so a missing name takes the
                ' Else branch instead of calling Replace on Nothing.
                If Len(mobjPartyTrader.CompanyName1) > 0 Then

                    ' The ampersand must be replaced before the other four characters. If it ran
                    ' later, it would turn the "&lt;" produced below into "&amp;lt;". For example,
                    ' "A & B <Co>" becomes "A &amp; B &lt;Co&gt;". Trim runs after this first
                    ' Replace, so the XML holds the trimmed text while the list column keeps the
                    ' untrimmed value.
                    strTranslate = mobjPartyTrader.CompanyName1.Replace("&", "&amp;").Trim
                    strTranslate = strTranslate.Replace("""", "&quot;")
                    strTranslate = strTranslate.Replace("'", "&apos;")
                    strTranslate = strTranslate.Replace("<", "&lt;")
                    strTranslate = strTranslate.Replace(">", "&gt;")

                    strXML.Append("<cbc:CompanyName1>" & strTranslate & "</cbc:CompanyName1>")
                Else
                    ' An empty or missing name still produces the element, with no content.
                    strXML.Append("<cbc:CompanyName1></cbc:CompanyName1>")

                End If
                lvItemLead(cntLoop1).SubItems.Insert(3, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.CompanyName2)))
                ' Same escaping and trimming as CompanyName1, applied to the second name line.
                If Len(mobjPartyTrader.CompanyName2) > 0 Then
                    strTranslate = mobjPartyTrader.CompanyName2.Replace("&", "&amp;").Trim
                    strTranslate = strTranslate.Replace("""", "&quot;")
                    strTranslate = strTranslate.Replace("'", "&apos;")
                    strTranslate = strTranslate.Replace("<", "&lt;")
                    strTranslate = strTranslate.Replace(">", "&gt;")
                    strXML.Append("<cbc:CompanyName2>" & strTranslate & "</cbc:CompanyName2>")
                Else
                    strXML.Append("<cbc:CompanyName2></cbc:CompanyName2>")

                End If
                lvItemLead(cntLoop1).SubItems.Insert(4, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.CompanyName3)))
                ' Same pattern again, so all three name lines are handled alike.
                If Len(mobjPartyTrader.CompanyName3) > 0 Then
                    strTranslate = mobjPartyTrader.CompanyName3.Replace("&", "&amp;").Trim
                    strTranslate = strTranslate.Replace("""", "&quot;")
                    strTranslate = strTranslate.Replace("'", "&apos;")
                    strTranslate = strTranslate.Replace("<", "&lt;")
                    strTranslate = strTranslate.Replace(">", "&gt;")
                    strXML.Append("<cbc:CompanyName3>" & strTranslate & "</cbc:CompanyName3>")
                Else
                    strXML.Append("<cbc:CompanyName3></cbc:CompanyName3>")

                End If
                lvItemLead(cntLoop1).SubItems.Insert(5, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.CompanyAddress1)))
                ' Address lines use the same manual escaping. Leading and trailing spaces are
                ' dropped from the XML but kept in the list.
                If Len(mobjPartyTrader.CompanyAddress1) > 0 Then
                    strTranslate = mobjPartyTrader.CompanyAddress1.Replace("&", "&amp;").Trim
                    strTranslate = strTranslate.Replace("""", "&quot;")
                    strTranslate = strTranslate.Replace("'", "&apos;")
                    strTranslate = strTranslate.Replace("<", "&lt;")
                    strTranslate = strTranslate.Replace(">", "&gt;")
                    strXML.Append("<cbc:CompanyAddress1>" & strTranslate & "</cbc:CompanyAddress1>")
                Else
                    strXML.Append("<cbc:CompanyAddress1></cbc:CompanyAddress1>")

                End If
                lvItemLead(cntLoop1).SubItems.Insert(6, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.CompanyAddress2)))
                If Len(mobjPartyTrader.CompanyAddress2) > 0 Then
                    strTranslate = mobjPartyTrader.CompanyAddress2.Replace("&", "&amp;").Trim
                    strTranslate = strTranslate.Replace("""", "&quot;")
                    strTranslate = strTranslate.Replace("'", "&apos;")
                    strTranslate = strTranslate.Replace("<", "&lt;")
                    strTranslate = strTranslate.Replace(">", "&gt;")
                    strXML.Append("<cbc:CompanyAddress2>" & strTranslate & "</cbc:CompanyAddress2>")
                Else
                    strXML.Append("<cbc:CompanyAddress2></cbc:CompanyAddress2>")

                End If
                lvItemLead(cntLoop1).SubItems.Insert(7, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.CompanyAddress3)))
                If Len(mobjPartyTrader.CompanyAddress3) > 0 Then
                    strTranslate = mobjPartyTrader.CompanyAddress3.Replace("&", "&amp;").Trim
                    strTranslate = strTranslate.Replace("""", "&quot;")
                    strTranslate = strTranslate.Replace("'", "&apos;")
                    strTranslate = strTranslate.Replace("<", "&lt;")
                    strTranslate = strTranslate.Replace(">", "&gt;")
                    strXML.Append("<cbc:CompanyAddress3>" & strTranslate & "</cbc:CompanyAddress3>")
                Else
                    strXML.Append("<cbc:CompanyAddress3></cbc:CompanyAddress3>")

                End If
                lvItemLead(cntLoop1).SubItems.Insert(8, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.MeIndicator)))
                lvItemLead(cntLoop1).SubItems.Insert(9, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.BGIndicator)))
                lvItemLead(cntLoop1).SubItems.Insert(10, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.InterBankGiroIndicator)))
                lvItemLead(cntLoop1).SubItems.Insert(11, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.SeaCarrierIndicator)))
                lvItemLead(cntLoop1).SubItems.Insert(12, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.AirCarrierIndicator)))
                lvItemLead(cntLoop1).SubItems.Insert(13, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.ConsigneeIndicator)))
                lvItemLead(cntLoop1).SubItems.Insert(14, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.ImporterIndicator)))
                lvItemLead(cntLoop1).SubItems.Insert(15, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.ExporterIndicator)))
                lvItemLead(cntLoop1).SubItems.Insert(16, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.SupplierManufacturerIndicator)))
                lvItemLead(cntLoop1).SubItems.Insert(17, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.ClaimantIndicator)))
                lvItemLead(cntLoop1).SubItems.Insert(18, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.EndUserIndicator)))
                lvItemLead(cntLoop1).SubItems.Insert(19, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.FreightForwarderIndicator)))
                lvItemLead(cntLoop1).SubItems.Insert(20, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.SupplierImporterRelationship)))
                lvItemLead(cntLoop1).SubItems.Insert(21, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.SupplierManufacturerCode)))
                lvItemLead(cntLoop1).SubItems.Insert(22, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.ContactPersonTitle)))
                ' The title goes through SecurityElement.Escape without a Len check or Trim,
                ' unlike the contact names that follow.
                strXML.Append("<cbc:ContactPersonTitle>" & System.Security.SecurityElement.Escape(CStr(mobjPartyTrader.ContactPersonTitle)) & "</cbc:ContactPersonTitle>")
                lvItemLead(cntLoop1).SubItems.Insert(23, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.ContactPersonName1)))
                ' Contact names use the same manual escaping and trimming as the company names.
                If Len(mobjPartyTrader.ContactPersonName1) > 0 Then
                    strTranslate = mobjPartyTrader.ContactPersonName1.Replace("&", "&amp;").Trim
                    strTranslate = strTranslate.Replace("""", "&quot;")
                    strTranslate = strTranslate.Replace("'", "&apos;")
                    strTranslate = strTranslate.Replace("<", "&lt;")
                    strTranslate = strTranslate.Replace(">", "&gt;")
                    strXML.Append("<cbc:ContactPersonName1>" & strTranslate & "</cbc:ContactPersonName1>")
                Else
                    strXML.Append("<cbc:ContactPersonName1></cbc:ContactPersonName1>")

                End If
                lvItemLead(cntLoop1).SubItems.Insert(24, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.ContactPersonName2)))
                If Len(mobjPartyTrader.ContactPersonName2) > 0 Then
                    strTranslate = mobjPartyTrader.ContactPersonName2.Replace("&", "&amp;").Trim
                    strTranslate = strTranslate.Replace("""", "&quot;")
                    strTranslate = strTranslate.Replace("'", "&apos;")
                    strTranslate = strTranslate.Replace("<", "&lt;")
                    strTranslate = strTranslate.Replace(">", "&gt;")
                    strXML.Append("<cbc:ContactPersonName2>" & strTranslate & "</cbc:ContactPersonName2>")
                Else
                    strXML.Append("<cbc:ContactPersonName2></cbc:ContactPersonName2>")


                End If
                lvItemLead(cntLoop1).SubItems.Insert(25, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.ContactPersonName3)))
                If Len(mobjPartyTrader.ContactPersonName3) > 0 Then
                    strTranslate = mobjPartyTrader.ContactPersonName3.Replace("&", "&amp;").Trim
                    strTranslate = strTranslate.Replace("""", "&quot;")
                    strTranslate = strTranslate.Replace("'", "&apos;")
                    strTranslate = strTranslate.Replace("<", "&lt;")
                    strTranslate = strTranslate.Replace(">", "&gt;")
                    strXML.Append("<cbc:ContactPersonName3>" & strTranslate & "</cbc:ContactPersonName3>")
                Else
                    strXML.Append("<cbc:ContactPersonName3></cbc:ContactPersonName3>")
                End If
                lvItemLead(cntLoop1).SubItems.Insert(26, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.ContactPersonNationality)))
                ' Nationality, IC number, telephone, handphone, fax, mailbox and email all use
                ' SecurityElement.Escape without trimming.
                strXML.Append("<cbc:ContactPersonNationality>" & System.Security.SecurityElement.Escape(CStr(mobjPartyTrader.ContactPersonNationality)) & "</cbc:ContactPersonNationality>")
                lvItemLead(cntLoop1).SubItems.Insert(27, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.ContactPersonICNumber)))
                strXML.Append("<cbc:ContactPersonICNumber>" & System.Security.SecurityElement.Escape(CStr(mobjPartyTrader.ContactPersonICNumber)) & "</cbc:ContactPersonICNumber>")
                lvItemLead(cntLoop1).SubItems.Insert(28, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.ContactPersonTelephoneNumber)))
                strXML.Append("<cbc:ContactPersonTelephoneNumber>" & System.Security.SecurityElement.Escape(CStr(mobjPartyTrader.ContactPersonTelephoneNumber)) & "</cbc:ContactPersonTelephoneNumber>")
                lvItemLead(cntLoop1).SubItems.Insert(29, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.ContactPersonHandphoneNumber)))
                strXML.Append("<cbc:ContactPersonHandphoneNumber>" & System.Security.SecurityElement.Escape(CStr(mobjPartyTrader.ContactPersonHandphoneNumber)) & "</cbc:ContactPersonHandphoneNumber>")
                lvItemLead(cntLoop1).SubItems.Insert(30, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.ContactPersonFaxNumber)))
                strXML.Append("<cbc:ContactPersonFaxNumber>" & System.Security.SecurityElement.Escape(CStr(mobjPartyTrader.ContactPersonFaxNumber)) & "</cbc:ContactPersonFaxNumber>")
                lvItemLead(cntLoop1).SubItems.Insert(31, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.ContactPersonMailbox)))
                strXML.Append("<cbc:ContactPersonMailbox>" & System.Security.SecurityElement.Escape(CStr(mobjPartyTrader.ContactPersonMailbox)) & "</cbc:ContactPersonMailbox>")
                lvItemLead(cntLoop1).SubItems.Insert(32, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.ContactPersonEmail)))
                strXML.Append("<cbc:ContactPersonEmail>" & System.Security.SecurityElement.Escape(CStr(mobjPartyTrader.ContactPersonEmail)) & "</cbc:ContactPersonEmail>")
                lvItemLead(cntLoop1).SubItems.Insert(33, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjPartyTrader.Remarks)))
                ' Advances to the next array slot. It stays aligned with the records because every
                ' record fills exactly one slot.
                cntLoop1 += 1


                ' Closes this record's element before the next record opens its own.
                strXML.Append("</PartyTrader>")
            Next


            lvList.Sorting = SortOrder.None

            ' Adds all rows in one call while redrawing is suspended, as in LoadList.
            Me.lvList.BeginUpdate()
            Me.lvList.Items.AddRange(lvItemLead)
            Me.lvList.EndUpdate()
        Catch appException As Exception
            ' Same reporting as the other handlers. After it, control still reaches the file write
            ' below.
            MessageBox.Show("TradEConnect Error: " + appException.Message + ". Error has been logged", "Party Trader Code Panel")
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRix.Utilities.CalnoRixExceptionEvent.LogNoPrompt(appException)
            End If
            TradEConnectDC.ErrorDatabase.LogException(appException)
        End Try
        ' Appended after the Try, so the document is always closed, whether or not the loop
        ' finished.
        strXML.Append("</InboundMessage></NewTradenetDeclaration>")

        mstrFileName = "PartyTrader.xml"

        ' The directory string is joined directly to the file name, so it must already end with a
        ' path separator. This StreamWriter constructor overwrites any existing file and writes
        ' UTF-8, which matches the encoding in the declaration.
        objSw = New System.IO.StreamWriter(CalnoRix.Utilities.CalnoRixRegReader.getDatabaseDirectory() & mstrFileName)
        objSw.Write(strXML.ToString)
        objSw.Close()
    End Sub

    ''' <summary>
    ''' Returns a DataSet with tblPartyHeader, holding one row of CR number, company name, the label
    ''' "CR NUMBER" and user ID, and tblUENPartyTrader, holding one row per record with 17 string
    ''' columns. On failure the error is reported and the partly filled DataSet is still returned.
    ''' </summary>
    Public Function LoadCRPartyTraderReport() As DataSet
        Dim dsReport As New DataSet
        Try
            Dim dtbPartyTrader As New DataTable

            Dim objConfig As TradEConnectUC.Configurations

            Dim objPair As DictionaryEntry

            Dim dtrNew As DataRow
            Dim mobjUENPartyTrader As TradEConnectUC.UENPartyTrader

            Dim strCompanyName As String = ""
            Dim dtbCRNumber As New DataTable
            ' The company name for the header comes from the first configuration entry.
            objConfig = New TradEConnectUC.Configurations(True)
            If Not objConfig Is Nothing Then
                ' The two name lines are joined with no separator, so "North" and "Trading" become
                ' "NorthTrading".
                strCompanyName = CStr(objConfig(0).CompanyName1 & objConfig(0).CompanyName2)
            End If

            If dsReport.Tables.Contains("tblPartyHeader") Then
                dsReport.Tables.Remove("tblPartyHeader")
                dsReport.AcceptChanges()
            End If
            dtbCRNumber = dsReport.Tables.Add("tblPartyHeader")
            dtbCRNumber.Columns.Add(New DataColumn("CRNumber", System.Type.GetType("System.String")))
            dtbCRNumber.Columns.Add(New DataColumn("CompanyName", System.Type.GetType("System.String")))
            dtbCRNumber.Columns.Add(New DataColumn("Header", System.Type.GetType("System.String")))
            dtbCRNumber.Columns.Add(New DataColumn("UserID", System.Type.GetType("System.String")))

            ' The header row takes the CR number and user ID from the application-wide variables.
            dtrNew = dtbCRNumber.NewRow
            dtrNew("CRNumber") = AppPublicVariables.pstrCRNumber
            dtrNew("CompanyName") = strCompanyName
            dtrNew("Header") = "CR NUMBER"
            dtrNew("UserID") = AppPublicVariables.pstrUserID
            dtbCRNumber.Rows.Add(dtrNew)

            If dsReport.Tables.Contains("tblUENPartyTrader") Then
                dsReport.Tables.Remove("tblUENPartyTrader")
                dsReport.AcceptChanges()
            End If
            dtbPartyTrader = dsReport.Tables.Add("tblUENPartyTrader")
            ' Replaces the panel's manager with the current instance, so the report and later list
            ' operations share it.
            mobjPartyTraderMgr = UENPartyTraderMgr.GetInstance

            ' Column names match the record's property names. Indicators, contact title, supplier
            ' fields and remarks are left out of the report table.
            dtbPartyTrader.Columns.Add(New DataColumn("CompanyCRNumber", System.Type.GetType("System.String")))
            dtbPartyTrader.Columns.Add(New DataColumn("CompanyName1", System.Type.GetType("System.String")))
            dtbPartyTrader.Columns.Add(New DataColumn("CompanyName2", System.Type.GetType("System.String")))
            dtbPartyTrader.Columns.Add(New DataColumn("CompanyName3", System.Type.GetType("System.String")))
            dtbPartyTrader.Columns.Add(New DataColumn("CompanyAddress1", System.Type.GetType("System.String")))
            dtbPartyTrader.Columns.Add(New DataColumn("CompanyAddress2", System.Type.GetType("System.String")))
            dtbPartyTrader.Columns.Add(New DataColumn("CompanyAddress3", System.Type.GetType("System.String")))
            dtbPartyTrader.Columns.Add(New DataColumn("ContactPersonName1", System.Type.GetType("System.String")))
            dtbPartyTrader.Columns.Add(New DataColumn("ContactPersonName2", System.Type.GetType("System.String")))
            dtbPartyTrader.Columns.Add(New DataColumn("ContactPersonName3", System.Type.GetType("System.String")))
            dtbPartyTrader.Columns.Add(New DataColumn("ContactPersonNationality", System.Type.GetType("System.String")))
            dtbPartyTrader.Columns.Add(New DataColumn("ContactPersonICNumber", System.Type.GetType("System.String")))
            dtbPartyTrader.Columns.Add(New DataColumn("ContactPersonTelephoneNumber", System.Type.GetType("System.String")))
            dtbPartyTrader.Columns.Add(New DataColumn("ContactPersonHandphoneNumber", System.Type.GetType("System.String")))
            dtbPartyTrader.Columns.Add(New DataColumn("ContactPersonFaxNumber", System.Type.GetType("System.String")))
            dtbPartyTrader.Columns.Add(New DataColumn("ContactPersonMailbox", System.Type.GetType("System.String")))
            dtbPartyTrader.Columns.Add(New DataColumn("ContactPersonEmail", System.Type.GetType("System.String")))
            ' One DataRow is added per manager entry, in enumeration order.
            For Each objPair In mobjPartyTraderMgr
                mobjUENPartyTrader = CType(objPair.Value, TradEConnectUC.UENPartyTrader)
                dtrNew = dtbPartyTrader.NewRow
                dtrNew("CompanyCRNumber") = mobjUENPartyTrader.CompanyCRNumber
                dtrNew("CompanyName1") = mobjUENPartyTrader.CompanyName1
                dtrNew("CompanyName2") = mobjUENPartyTrader.CompanyName2
                dtrNew("CompanyName3") = mobjUENPartyTrader.CompanyName3
                dtrNew("CompanyAddress1") = mobjUENPartyTrader.CompanyAddress1
                dtrNew("CompanyAddress2") = mobjUENPartyTrader.CompanyAddress2
                dtrNew("CompanyAddress3") = mobjUENPartyTrader.CompanyAddress3
                dtrNew("ContactPersonName1") = mobjUENPartyTrader.ContactPersonName1
                dtrNew("ContactPersonName2") = mobjUENPartyTrader.ContactPersonName2
                dtrNew("ContactPersonName3") = mobjUENPartyTrader.ContactPersonName3
                dtrNew("ContactPersonNationality") = mobjUENPartyTrader.ContactPersonNationality
                dtrNew("ContactPersonICNumber") = mobjUENPartyTrader.ContactPersonICNumber
                dtrNew("ContactPersonTelephoneNumber") = mobjUENPartyTrader.ContactPersonTelephoneNumber
                dtrNew("ContactPersonHandphoneNumber") = mobjUENPartyTrader.ContactPersonHandphoneNumber
                dtrNew("ContactPersonFaxNumber") = mobjUENPartyTrader.ContactPersonFaxNumber
                dtrNew("ContactPersonMailbox") = mobjUENPartyTrader.ContactPersonMailbox
                dtrNew("ContactPersonEmail") = mobjUENPartyTrader.ContactPersonEmail
                dtbPartyTrader.Rows.Add(dtrNew)
            Next
        Catch appException As Exception
            ' After reporting, control falls through to the Return, so callers always get a
            ' DataSet object.
            MessageBox.Show("TradEConnect Error: " + appException.Message + ". Error has been logged", "Party Trader Code Panel")
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRix.Utilities.CalnoRixExceptionEvent.LogNoPrompt(appException)
            End If
            TradEConnectDC.ErrorDatabase.LogException(appException)
        End Try
        Return dsReport
    End Function

#End Region

#Region "Object Chnage"

    ''' <summary>
    ''' Keeps lvList and the manager in step with an edited object. Add puts the object in the
    ''' manager first and then appends a row. Update rewrites the first row whose Tag matches. Any
    ''' other change only refreshes the caption. Failures, including one from the manager's Add, are
    ''' shown and logged, and they set mbolItemExisted.
    ''' </summary>
    Public Sub ObjectHasChange(ByVal sender As Object, ByVal e As TradEConnectUC.ChangedEventArgs)
        Try
            ' The sender is the UENPartyTrader that raised ObjectChanged, forwarded by
            ' mobjPartyTrader_ObjectChanged.
            Dim mobjUENPartyTrader As TradEConnectUC.UENPartyTrader = CType(sender, TradEConnectUC.UENPartyTrader)
            Dim lviItem As ListViewItem
            Select Case e.Change
                Case TradEConnectUC.ChangedEventArgs.eChange.Add
                    ' Because this call comes before the row is built, an exception here means no
                    ' row is appended and the caption is not updated.
                    Me.mobjPartyTraderMgr.Add(mobjUENPartyTrader)
                    lviItem = New ListViewItem(mobjUENPartyTrader.ToString)
                    lviItem.Tag = mobjUENPartyTrader.InhouseShortCode
                    ' SubItems.Add appends in column order 1 to 33, matching the headers in
                    ' LoadList. Values are added as the properties return them, without the
                    ' Boolean conversion that the Update case applies.
                    lviItem.SubItems.Add(mobjUENPartyTrader.CompanyCRNumber)
                    lviItem.SubItems.Add(mobjUENPartyTrader.CompanyName1)
                    lviItem.SubItems.Add(mobjUENPartyTrader.CompanyName2)
                    lviItem.SubItems.Add(mobjUENPartyTrader.CompanyName3)
                    lviItem.SubItems.Add(mobjUENPartyTrader.CompanyAddress1)
                    lviItem.SubItems.Add(mobjUENPartyTrader.CompanyAddress2)
                    lviItem.SubItems.Add(mobjUENPartyTrader.CompanyAddress3)
                    lviItem.SubItems.Add(mobjUENPartyTrader.MeIndicator)
                    lviItem.SubItems.Add(mobjUENPartyTrader.BGIndicator)
                    lviItem.SubItems.Add(mobjUENPartyTrader.InterBankGiroIndicator)
                    lviItem.SubItems.Add(mobjUENPartyTrader.SeaCarrierIndicator)
                    lviItem.SubItems.Add(mobjUENPartyTrader.AirCarrierIndicator)
                    lviItem.SubItems.Add(mobjUENPartyTrader.ConsigneeIndicator)
                    lviItem.SubItems.Add(mobjUENPartyTrader.ImporterIndicator)
                    lviItem.SubItems.Add(mobjUENPartyTrader.ExporterIndicator)
                    lviItem.SubItems.Add(mobjUENPartyTrader.SupplierManufacturerIndicator)
                    lviItem.SubItems.Add(mobjUENPartyTrader.ClaimantIndicator)
                    lviItem.SubItems.Add(mobjUENPartyTrader.EndUserIndicator)
                    lviItem.SubItems.Add(mobjUENPartyTrader.FreightForwarderIndicator)
                    lviItem.SubItems.Add(mobjUENPartyTrader.SupplierImporterRelationship)
                    lviItem.SubItems.Add(mobjUENPartyTrader.SupplierManufacturerCode)
                    lviItem.SubItems.Add(mobjUENPartyTrader.ContactPersonTitle)
                    lviItem.SubItems.Add(mobjUENPartyTrader.ContactPersonName1)
                    lviItem.SubItems.Add(mobjUENPartyTrader.ContactPersonName2)
                    lviItem.SubItems.Add(mobjUENPartyTrader.ContactPersonName3)
                    lviItem.SubItems.Add(mobjUENPartyTrader.ContactPersonNationality)
                    lviItem.SubItems.Add(mobjUENPartyTrader.ContactPersonICNumber)
                    lviItem.SubItems.Add(mobjUENPartyTrader.ContactPersonTelephoneNumber)
                    lviItem.SubItems.Add(mobjUENPartyTrader.ContactPersonHandphoneNumber)
                    lviItem.SubItems.Add(mobjUENPartyTrader.ContactPersonFaxNumber)
                    lviItem.SubItems.Add(mobjUENPartyTrader.ContactPersonMailbox)
                    lviItem.SubItems.Add(mobjUENPartyTrader.ContactPersonEmail)
                    lviItem.SubItems.Add(mobjUENPartyTrader.Remarks)
                    Me.lvList.Items.Add(lviItem)
                Case TradEConnectUC.ChangedEventArgs.eChange.Update
                    ' Searches the rows one by one, comparing each Tag as a string with the edited
                    ' record's InhouseShortCode. Only the first match is rewritten. If no row
                    ' matches, nothing changes apart from the caption.
                    For Each lviItem In Me.lvList.Items
                        If System.Convert.ToString(lviItem.Tag) = mobjUENPartyTrader.InhouseShortCode Then
                            ' Rewrites by index from 1 to 33. Column 0, the ToString text, is left
                            ' as it was.
                            lviItem.SubItems(1).Text = mobjUENPartyTrader.CompanyCRNumber
                            lviItem.SubItems(2).Text = mobjUENPartyTrader.CompanyName1
                            lviItem.SubItems(3).Text = mobjUENPartyTrader.CompanyName2
                            lviItem.SubItems(4).Text = mobjUENPartyTrader.CompanyName3
                            lviItem.SubItems(5).Text = mobjUENPartyTrader.CompanyAddress1
                            lviItem.SubItems(6).Text = mobjUENPartyTrader.CompanyAddress2
                            lviItem.SubItems(7).Text = mobjUENPartyTrader.CompanyAddress3
                            ' Most indicator columns are shown through Convert.ToBoolean, so after
                            ' an update they read "True" or "False". BGIndicator at index 9 uses
                            ' CStr instead.
                            lviItem.SubItems(8).Text = System.Convert.ToBoolean(mobjUENPartyTrader.MeIndicator).ToString()
                            lviItem.SubItems(9).Text = CStr(mobjUENPartyTrader.BGIndicator)
                            lviItem.SubItems(10).Text = System.Convert.ToBoolean(mobjUENPartyTrader.InterBankGiroIndicator).ToString()
                            lviItem.SubItems(11).Text = System.Convert.ToBoolean(mobjUENPartyTrader.SeaCarrierIndicator).ToString()
                            lviItem.SubItems(12).Text = System.Convert.ToBoolean(mobjUENPartyTrader.AirCarrierIndicator).ToString()
                            lviItem.SubItems(13).Text = System.Convert.ToBoolean(mobjUENPartyTrader.ConsigneeIndicator).ToString()
                            lviItem.SubItems(14).Text = System.Convert.ToBoolean(mobjUENPartyTrader.ImporterIndicator).ToString()
                            lviItem.SubItems(15).Text = System.Convert.ToBoolean(mobjUENPartyTrader.ExporterIndicator).ToString()
                            lviItem.SubItems(16).Text = System.Convert.ToBoolean(mobjUENPartyTrader.SupplierManufacturerIndicator).ToString()
                            lviItem.SubItems(17).Text = System.Convert.ToBoolean(mobjUENPartyTrader.ClaimantIndicator).ToString()
                            lviItem.SubItems(18).Text = System.Convert.ToBoolean(mobjUENPartyTrader.EndUserIndicator).ToString()
                            lviItem.SubItems(19).Text = System.Convert.ToBoolean(mobjUENPartyTrader.FreightForwarderIndicator).ToString()
                            lviItem.SubItems(20).Text = CStr(mobjUENPartyTrader.SupplierImporterRelationship)
                            lviItem.SubItems(21).Text = CStr(mobjUENPartyTrader.SupplierManufacturerCode)
                            lviItem.SubItems(22).Text = mobjUENPartyTrader.ContactPersonTitle
                            lviItem.SubItems(23).Text = mobjUENPartyTrader.ContactPersonName1
                            lviItem.SubItems(24).Text = mobjUENPartyTrader.ContactPersonName2
                            lviItem.SubItems(25).Text = mobjUENPartyTrader.ContactPersonName3
                            lviItem.SubItems(26).Text = mobjUENPartyTrader.ContactPersonNationality
                            lviItem.SubItems(27).Text = mobjUENPartyTrader.ContactPersonICNumber
                            lviItem.SubItems(28).Text = mobjUENPartyTrader.ContactPersonTelephoneNumber
                            lviItem.SubItems(29).Text = mobjUENPartyTrader.ContactPersonHandphoneNumber
                            lviItem.SubItems(30).Text = mobjUENPartyTrader.ContactPersonFaxNumber
                            lviItem.SubItems(31).Text = mobjUENPartyTrader.ContactPersonMailbox
                            lviItem.SubItems(32).Text = mobjUENPartyTrader.ContactPersonEmail
                            lviItem.SubItems(33).Text = mobjUENPartyTrader.Remarks
                            Exit For
                        End If
                    Next
            End Select
            ' After an Add the count includes the new record. After an Update it is unchanged.
            Me.PaneCaption2.Caption = "Party/Trader Profile |" & StrDup(99, " ") & "Total Record Found : " & mobjPartyTraderMgr.Count()
        Catch appException As Exception
            ' Set before reporting, so the flag records any failure of this handler, including one
            ' from the manager's Add.
            Me.mbolItemExisted = True
            MessageBox.Show("TradEConnect Error: " + appException.Message + ". Error has been logged", "Party Trader Code Panel")
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRix.Utilities.CalnoRixExceptionEvent.LogNoPrompt(appException)
            End If
            TradEConnectDC.ErrorDatabase.LogException(appException)
        End Try
    End Sub

    ''' <summary>
    ''' Drops the reference to a closed form. btnAdd_Click and EditButton_Click each build a new
    ''' form.
    ''' </summary>
    Private Sub mfrmPartyTrader_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles mfrmPartyTrader.Closed
        Me.mfrmPartyTrader = Nothing
    End Sub

    ''' <summary>
    ''' Routes the WithEvents record's ObjectChanged event into ObjectHasChange, so whichever record
    ''' was last assigned to mobjPartyTrader drives the list updates.
    ''' </summary>
    Private Sub mobjPartyTrader_ObjectChanged(ByVal sender As Object, ByVal e As TradEConnectUC.ChangedEventArgs) Handles mobjPartyTrader.ObjectChanged
        ObjectHasChange(CType(sender, Object), CType(e, TradEConnectUC.ChangedEventArgs))
    End Sub
#End Region

#Region "Add and Edit"
    ''' <summary>Opens the edit form on a new record; its Save reaches ObjectHasChange through ObjectChanged.</summary>
    Protected Overrides Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The blank record goes into the WithEvents field before the form is built. ObjectChanged
        ' is therefore already subscribed when the form saves it.
        mobjPartyTrader = New TradEConnectUC.UENPartyTrader
        mfrmPartyTrader = New UENPartyTrader.frmUENPartyTrader(mobjPartyTrader)
        ' ShowDialog blocks until the form closes. Any ObjectChanged raised meanwhile updates the
        ' list on this same call path.
        mfrmPartyTrader.ShowDialog()
    End Sub

    ''' <summary>Opens the edit form on the selected record; its Update reaches ObjectHasChange through ObjectChanged.</summary>
    Protected Overrides Sub EditButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Without a selection there is no Tag to look up.
        If lvList.SelectedItems.Count = 0 Then Exit Sub
        ' Looks the record up by the row's InhouseShortCode Tag. Assigning it to the WithEvents
        ' field moves the ObjectChanged subscription to this record.
        mobjPartyTrader = mobjPartyTraderMgr.Item(lvList.SelectedItems(0).Tag)
        mfrmPartyTrader = New UENPartyTrader.frmUENPartyTrader(mobjPartyTrader)
        ' Modal, like Add. On close, the Closed handler clears mfrmPartyTrader.
        mfrmPartyTrader.ShowDialog()
    End Sub
#End Region
End Class
