' Shows the party/trader profiles held by PartyTraderMgr in a list view and lets the user add,
' edit, delete and print them. LoadList fills the rows from the manager's singleton. Add and Edit
' open frmPartyTrader on a PartyTrader object, and that object's ObjectChanged event comes back
' through ObjectHasChange to update the manager and the rows. Delete removes a record from its own
' store, from the manager and from the list. Printing first calls LoadUENPartyTraderXML, which
' refills the list and writes the profiles to PartyTrader.xml, and then opens the report viewer.
' Each row's Tag holds the record's InhouseShortCode, and every lookup by selection or change goes
' through that key.
Imports System.IO
Imports TradEConnect.AppPublicVariables
Imports TradEConnectUC
Imports TradEConnectDC
Imports CLord.ArchiveRestore
Imports CLord.Utilities
Imports System.Text
Imports CLord.Reports
Imports PartyTrader
Imports CLord.Windows.Control.Base

''' <summary>
''' Right-hand pane for the UEN Party/Trader profile. Add, Edit and Delete override the base pane's
''' button handlers, and the menu items below forward to those overrides.
''' </summary>
Public Class pnlPartyTrader
    Inherits PaneRight

#Region " Local Variables "

    ''' <summary>
    ''' WithEvents field: whichever PartyTrader is assigned here has its ObjectChanged event routed
    ''' to ObjectHasChange. Assigning a new object moves the subscription to it, so only the most
    ''' recently opened record is heard.
    ''' </summary>
    Private WithEvents mobjPartyTrader As TradEConnectUC.PartyTrader
    ''' <summary>
    ''' Record store used for lookups, counts and removal. LoadList, LoadUENPartyTraderXML and
    ''' LoadUENPartyTraderReport each replace it with PartyTraderMgr.GetInstance() before reading
    ''' it.
    ''' </summary>
    Private mobjPartyTraderMgr As PartyTraderMgr
    ''' <summary>
    ''' Edit form for the current record. It is WithEvents so that its Closed event can reset this
    ''' field.
    ''' </summary>
    Private WithEvents mfrmPartyTrader As PartyTrader.frmPartyTrader
    Private mobjAccount As TradEConnectUC.Account
    Private mbolFileCreated As Boolean = False
    ''' <summary>
    ''' Set only when ObjectHasChange fails. The error is then shown and logged.
    ''' </summary>
    Private mbolItemExisted As Boolean = False

#End Region

    ''' <summary>
    ''' Builds the designer controls and then binds the Add button to the overridden btnAdd_Click.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        AddHandler btnAdd.Click, AddressOf btnAdd_Click
    End Sub

#Region " Public Properties "

    ''' <summary>
    ''' Stores the given record as the WithEvents field, so ObjectHasChange now handles that
    ''' record's ObjectChanged events.
    ''' </summary>
    Public WriteOnly Property PartyTrader(ByVal mobjPartyTrader As TradEConnectUC.PartyTrader) As TradEConnectUC.PartyTrader
        Set(ByVal Value As TradEConnectUC.PartyTrader)
            Me.mobjPartyTrader = Value
        End Set
    End Property

    ''' <summary>
    ''' Replaces the manager used by Edit and Delete until a load method fetches GetInstance()
    ''' again.
    ''' </summary>
    Public WriteOnly Property PartyTraderMgr(ByVal mobjPartyTraderMgr As PartyTraderMgr) As PartyTraderMgr
        Set(ByVal Value As PartyTraderMgr)
            Me.mobjPartyTraderMgr = Value
        End Set
    End Property

    ''' <summary>
    ''' Starts as a ProgressBar that is not placed on any form. LoadList shows and steps whichever
    ''' bar is set through MainProgressBar.
    ''' </summary>
    Private mobjProgressBar As ProgressBar = New ProgressBar
    Public WriteOnly Property MainProgressBar() As ProgressBar
        Set(ByVal Value As ProgressBar)
            Me.mobjProgressBar = Value
        End Set
    End Property
#End Region

#Region "ToolStripMenu"

    ''' <summary>
    ''' The context-menu items call the same handlers as the toolbar buttons and pass those buttons
    ''' as sender, so both paths behave the same.
    ''' </summary>
    Private Sub AddNewToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddNewToolStripMenuItem.Click
        btnAdd_Click(Me.btnAdd, System.EventArgs.Empty)
    End Sub

    Private Sub EditToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditToolStripMenuItem.Click
        EditButton_Click(btnEdit, System.EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Deletes the first selected record after the user confirms. The steps run in a fixed order:
    ''' the record's own Delete, then removal from the manager by InhouseShortCode, then removal of
    ''' the row. If Delete throws, the manager and the list are left unchanged and the error is
    ''' shown and logged.
    ''' </summary>
    Protected Overrides Sub DeleteButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim dlgResult As DialogResult
            Dim lvItem As ListViewItem
            Dim objPartyTrader As TradEConnectUC.PartyTrader
            ' With nothing selected the handler does nothing.
            If Me.lvList.SelectedItems.Count > 0 Then
                ' The row's Tag is the InhouseShortCode, which is the key the manager is indexed
                ' by.
                objPartyTrader = mobjPartyTraderMgr.Item(lvList.SelectedItems(0).Tag)
                dlgResult = MessageBox.Show _
                    ("Do you want to delete the '" & objPartyTrader.InhouseShortCode & "' Party?", "Confirm Delete", _
                    MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If dlgResult = DialogResult.Yes Then
                    ' Removing the record from its store comes first, so a failure here leaves the
                    ' record still shown and still counted.
                    objPartyTrader.Delete()
                    mobjPartyTraderMgr.Remove(objPartyTrader.InhouseShortCode)
                    ' The row is removed only after the manager's Remove, so the caption count
                    ' below reflects the removal.
                    lvList.SelectedItems(0).Remove()
                    ' The caption shows the manager's Count after removal. For example, three
                    ' records before the delete show "Total Record Found : 2" afterwards.
                    PaneCaption2.Caption = "UEN Party/Trader Profile |                                                                                            Total Record Found : " & mobjPartyTraderMgr.Count
                End If
            End If
        Catch exp As Exception
            ' Every handler in this pane uses the same error pattern: show the message, send it to
            ' the CLord exception log only for users in the built-in Administrator role, and
            ' always write it to ErrorDatabase.
            MessageBox.Show("TradEConnect Error: " & exp.Message & ". Error has been logged", "Party Trader Code Panel")
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then CLordExceptionEvent.LogNoPrompt(exp)
            ErrorDatabase.LogException(exp)
        End Try
    End Sub

    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        DeleteButton_Click(btnDelete, System.EventArgs.Empty)
    End Sub

    Private Sub btnFilters_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFilters.Click

    End Sub

    ''' <summary>
    ''' Builds PartyTrader.xml before the report viewer opens, so the file is written by the time
    ''' the "PartyUEN" report is shown.
    ''' </summary>
    Private Sub btnPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        ' This call also clears and refills lvList as a side effect. Any selection is lost when
        ' the user prints.
        LoadUENPartyTraderXML()
        ' The second argument is passed as False to the viewer's constructor. The viewer is shown
        ' maximized and modally.
        Dim frmReport As New CLord.Windows.Control.Base.frmReportViewer("PartyUEN", False)
        frmReport.WindowState = FormWindowState.Maximized
        frmReport.ShowDialog()
        ' The dialog is disposed as soon as it closes, because ShowDialog does not dispose the
        ' form on its own.
        frmReport.Dispose()
        frmReport = Nothing
    End Sub
    Private Sub PrintToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrintToolStripMenuItem.Click
        btnPrint_Click(btnPrint, System.EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' A right-click opens the pane's context menu at the pointer.
    ''' </summary>
    Private Sub lvList_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvList.MouseClick
        If lvList.Items.Count = -1 Then Exit Sub
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' The click position is offset by the list's DisplayRectangle origin and given
            ' relative to lvList. With an origin of (0,0), a click at (40,15) opens the menu at
            ' (40,15).
            Dim p As Point = lvList.DisplayRectangle.Location
            p.X = p.X + e.X
            p.Y = p.Y + e.Y
            ContextMenuStrip1.Show(lvList, p)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Writes a header line of column names, then one line per row, with values joined by
    ''' seperateChar. For columns A and B, separator "," and a row (1, 2), the file holds "A,B" then
    ''' "1,2". Values are written as they are, with no quoting. Any failure is reported, and a
    ''' partly written file may remain.
    ''' </summary>
    Public Sub DataTable2CSV(ByVal table As DataTable, ByVal filename As String, ByVal seperateChar As String)
        ' Declared outside the Try so that Finally can close whatever writer was opened, even when
        ' a later write fails.
        Dim writer As StreamWriter = Nothing
        Try
            ' The StreamWriter(path) constructor creates the file or overwrites an existing one.
            writer = New StreamWriter(filename)
            ' The separator starts empty, so the first value on each line has no leading
            ' separator. It is set to seperateChar after the first value.
            Dim sep As String = ""

            ' first write a line with the columns name
            Dim sb As New StringBuilder
            For Each col As DataColumn In table.Columns
                sb.Append(sep).Append(col.ColumnName)
                ' With columns A, B and C, the first pass appends "A", the next two append ",B"
                ' and ",C", which gives "A,B,C".
                sep = seperateChar
            Next
            writer.WriteLine(sb.ToString())

            ' then write all the rows
            For Each row As DataRow In table.Rows
                ' Reset for every row so each data line also starts without a separator.
                sep = ""
                sb = New StringBuilder

                For Each col As DataColumn In table.Columns
                    ' Values are read by column name and appended through their ToString. A DBNull
                    ' cell therefore adds nothing between two separators, for example "1,,3".
                    sb.Append(sep).Append(row(col.ColumnName))
                    sep = seperateChar
                Next
                writer.WriteLine(sb.ToString())
            Next
            writer.Close()
        Catch exp As Exception
            MessageBox.Show("TradEConnect Error: " & exp.Message & ". Error has been logged", "Party Trader Code Panel")
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then CLordExceptionEvent.LogNoPrompt(exp)
            ErrorDatabase.LogException(exp)
        Finally
            If writer IsNot Nothing Then writer.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Prepares the pane's captions and buttons and returns the caption text through the ByRef
    ''' argument so the caller can show it too.
    ''' </summary>
    Public Sub LoadTitle(ByRef mstrCaption As String)
        ' Duplicate and Filters are disabled for this pane.
        btnDuplicate.Enabled = False
        btnFilters.Enabled = False
        PaneCaption1.Caption = "Maintenance - UEN Party/Trader Profile"
        PaneCaption2.Caption = "UEN Party/Trader Profile"
        mstrCaption = "UEN Party/Trader Profile"

        ' Calls GetInstanceRefresh on the manager type. The load methods below then read the
        ' manager through GetInstance().
        TradEConnectUC.PartyTraderMgr.GetInstanceRefresh()
    End Sub
    ''' <summary>
    ''' Rebuilds every row from the manager while driving the progress bar. Rows are collected in an
    ''' array and added in one AddRange between BeginUpdate and EndUpdate, so the list redraws once
    ''' rather than once per record. On failure the bar is hidden and the error is shown and logged.
    ''' </summary>
    Public Sub LoadList()
        Try
            ' The bar counts from 0 in steps of 1, and its Maximum is set to the record count
            ' below, so it fills up as the records are processed.
            Me.mobjProgressBar.Visible = True
            Me.mobjProgressBar.Step = 1
            Me.mobjProgressBar.Value = 0

            Dim objPartyTraderEntry As DictionaryEntry
            Dim objPartyTrader As TradEConnectUC.PartyTrader
            Dim lvItem As ListViewItem

            ' Column reorder only changes how columns are displayed. The subitem indexes used here
            ' and in ObjectHasChange stay the same.
            Me.lvList.AllowColumnReorder = True
            Me.lvList.Sorting = SortOrder.None
            ' Columns are created only on the first load. Later loads keep the existing headers,
            ' widths and order.
            If Me.lvList.Columns.Count = 0 Then
                With Me.lvList
                    .Columns.Add("Inhouse/Short Code", 120, HorizontalAlignment.Left)
                    .Columns.Add("UEN", 120, HorizontalAlignment.Left)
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
                End With
            End If
            ' Old rows are cleared before the manager is read, so a reload never duplicates rows.
            Me.lvList.Items.Clear()

            mobjPartyTraderMgr = TradEConnectUC.PartyTraderMgr.GetInstance()
            ' Maximum equals the record count and each record adds one step. Five records end at
            ' Value 5.
            Me.mobjProgressBar.Maximum = mobjPartyTraderMgr.Count
            Dim iTmp As Integer
            ' The array size matches the manager's Count, which is its upper bound plus one. With
            ' zero records the array is empty and AddRange adds nothing.
            Dim lvItems(mobjPartyTraderMgr.Count - 1) As ListViewItem
            iTmp = 0
            For Each objPartyTraderEntry In mobjPartyTraderMgr
                objPartyTrader = DirectCast(objPartyTraderEntry.Value, TradEConnectUC.PartyTrader)

                ' Column 0 shows the record's ToString text. The key is kept separately in Tag
                ' below.
                lvItems(iTmp) = New ListViewItem(objPartyTrader.ToString)
                ' Tag holds InhouseShortCode. Delete, Edit and the Update branch of
                ' ObjectHasChange find records by this value, not by the displayed text.
                lvItems(iTmp).Tag = objPartyTrader.InhouseShortCode
                ' A new ListViewItem already holds its own text at subitem 0. Inserting at 1, 2, 3
                ' and so on in order therefore appends each value at the index of its column
                ' header, and subitem n lines up with column n.
                lvItems(iTmp).SubItems.Insert(1, New ListViewItem.ListViewSubItem(Nothing, objPartyTrader.CompanyCRNumber))
                lvItems(iTmp).SubItems.Insert(2, New ListViewItem.ListViewSubItem(Nothing, objPartyTrader.CompanyName1))
                lvItems(iTmp).SubItems.Insert(3, New ListViewItem.ListViewSubItem(Nothing, objPartyTrader.CompanyName2))
                lvItems(iTmp).SubItems.Insert(4, New ListViewItem.ListViewSubItem(Nothing, objPartyTrader.CompanyName3))
                lvItems(iTmp).SubItems.Insert(5, New ListViewItem.ListViewSubItem(Nothing, objPartyTrader.CompanyAddress1))
                lvItems(iTmp).SubItems.Insert(6, New ListViewItem.ListViewSubItem(Nothing, objPartyTrader.CompanyAddress2))
                lvItems(iTmp).SubItems.Insert(7, New ListViewItem.ListViewSubItem(Nothing, objPartyTrader.CompanyAddress3))
                ' Indicator values are turned into text with CStr. BGIndicator at index 9 is
                ' assigned without a conversion.
                lvItems(iTmp).SubItems.Insert(8, New ListViewItem.ListViewSubItem(Nothing, CStr(objPartyTrader.MeIndicator)))
                lvItems(iTmp).SubItems.Insert(9, New ListViewItem.ListViewSubItem(Nothing, objPartyTrader.BGIndicator))
                lvItems(iTmp).SubItems.Insert(10, New ListViewItem.ListViewSubItem(Nothing, CStr(objPartyTrader.InterBankGiroIndicator)))
                lvItems(iTmp).SubItems.Insert(11, New ListViewItem.ListViewSubItem(Nothing, CStr(objPartyTrader.SeaCarrierIndicator)))
                lvItems(iTmp).SubItems.Insert(12, New ListViewItem.ListViewSubItem(Nothing, CStr(objPartyTrader.AirCarrierIndicator)))
                lvItems(iTmp).SubItems.Insert(13, New ListViewItem.ListViewSubItem(Nothing, CStr(objPartyTrader.ConsigneeIndicator)))
                lvItems(iTmp).SubItems.Insert(14, New ListViewItem.ListViewSubItem(Nothing, CStr(objPartyTrader.ImporterIndicator)))
                lvItems(iTmp).SubItems.Insert(15, New ListViewItem.ListViewSubItem(Nothing, CStr(objPartyTrader.ExporterIndicator)))
                lvItems(iTmp).SubItems.Insert(16, New ListViewItem.ListViewSubItem(Nothing, CStr(objPartyTrader.SupplierManufacturerIndicator)))
                lvItems(iTmp).SubItems.Insert(17, New ListViewItem.ListViewSubItem(Nothing, CStr(objPartyTrader.ClaimantIndicator)))
                lvItems(iTmp).SubItems.Insert(18, New ListViewItem.ListViewSubItem(Nothing, CStr(objPartyTrader.EndUserIndicator)))
                lvItems(iTmp).SubItems.Insert(19, New ListViewItem.ListViewSubItem(Nothing, CStr(objPartyTrader.FreightForwarderIndicator)))
                lvItems(iTmp).SubItems.Insert(20, New ListViewItem.ListViewSubItem(Nothing, objPartyTrader.SupplierImporterRelationship))
                lvItems(iTmp).SubItems.Insert(21, New ListViewItem.ListViewSubItem(Nothing, objPartyTrader.SupplierManufacturerCode))
                lvItems(iTmp).SubItems.Insert(22, New ListViewItem.ListViewSubItem(Nothing, objPartyTrader.ContactPersonTitle))
                lvItems(iTmp).SubItems.Insert(23, New ListViewItem.ListViewSubItem(Nothing, objPartyTrader.ContactPersonName1))
                lvItems(iTmp).SubItems.Insert(24, New ListViewItem.ListViewSubItem(Nothing, objPartyTrader.ContactPersonName2))
                lvItems(iTmp).SubItems.Insert(25, New ListViewItem.ListViewSubItem(Nothing, objPartyTrader.ContactPersonName3))
                lvItems(iTmp).SubItems.Insert(26, New ListViewItem.ListViewSubItem(Nothing, objPartyTrader.ContactPersonNationality))
                lvItems(iTmp).SubItems.Insert(27, New ListViewItem.ListViewSubItem(Nothing, objPartyTrader.ContactPersonICNumber))
                lvItems(iTmp).SubItems.Insert(28, New ListViewItem.ListViewSubItem(Nothing, objPartyTrader.ContactPersonTelephoneNumber))
                lvItems(iTmp).SubItems.Insert(29, New ListViewItem.ListViewSubItem(Nothing, objPartyTrader.ContactPersonHandphoneNumber))
                lvItems(iTmp).SubItems.Insert(30, New ListViewItem.ListViewSubItem(Nothing, objPartyTrader.ContactPersonFaxNumber))
                lvItems(iTmp).SubItems.Insert(31, New ListViewItem.ListViewSubItem(Nothing, objPartyTrader.ContactPersonMailbox))
                lvItems(iTmp).SubItems.Insert(32, New ListViewItem.ListViewSubItem(Nothing, objPartyTrader.ContactPersonEmail))
                lvItems(iTmp).SubItems.Insert(33, New ListViewItem.ListViewSubItem(Nothing, objPartyTrader.Remarks))

                ' iTmp moves in step with the enumeration, so each record fills the next array
                ' slot.
                iTmp = iTmp + 1
                Me.mobjProgressBar.PerformStep()
            Next

            ' BeginUpdate and EndUpdate wrap the single AddRange, so the list redraws once.
            Me.lvList.BeginUpdate()
            Me.lvList.Items.AddRange(lvItems)
            Me.lvList.EndUpdate()

            ' Calls the column-click handler for column 0 as if the first header had been clicked,
            ' once all rows are in place.
            Dim myArgs As ColumnClickEventArgs = New ColumnClickEventArgs(0)
            lvList_ColumnClick(Me.lvList, myArgs)
            Me.mobjProgressBar.Visible = False

            Me.lvList.Focus()
            ' The caption count is the manager's Count, which is also the number of rows just
            ' added.
            PaneCaption2.Caption = "UEN Party/Trader Profile |                                                                                            Total Record Found : " & mobjPartyTraderMgr.Count

        Catch exp As Exception
            ' Hidden here as well, so a failed load does not leave the bar on screen.
            Me.mobjProgressBar.Visible = False
            MessageBox.Show("TradEConnect Error: " & exp.Message & ". Error has been logged", "Party Trader Code Panel")
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then CLordExceptionEvent.LogNoPrompt(exp)
            ErrorDatabase.LogException(exp)
        Finally

        End Try

    End Sub


    ''' <summary>
    ''' Rebuilds the list rows in the same column layout as LoadList and builds a
    ''' NewTradenetDeclaration XML document from the same records. The result is written to
    ''' PartyTrader.xml in the database directory. The XML and the rows are built in one pass, one
    ''' PartyTrader element per record. The root and InboundMessage elements are opened before the
    ''' Try and closed after it, so the file is written even when the loop fails part way.
    ''' </summary>
    Public Sub LoadUENPartyTraderXML()
        Dim strXML As New StringBuilder
        ' The dateTime attribute is year, month, day, hour and minute, each part zero-padded.
        strXML.Append("<?xml version=" & Chr(34) & "1.0" & _
            Chr(34) & " encoding=" & Chr(34) & "UTF-8" & Chr(34) & "?>" & _
            "<NewTradenetDeclaration xmlns=" & Chr(34) & "urn:crimsonlogic:tn:schema:xsd:NewTradenetDeclaration" & Chr(34) & _
            " xmlns:cbc=" & Chr(34) & "urn:crimsonlogic:tn:schema:xsd:CommonBasicComponents-2" & Chr(34) & _
            " xmlns:cac=" & Chr(34) & "urn:crimsonlogic:tn:schema:xsd:CommonAggregateComponents-2" & Chr(34) & _
            " xmlns:inp=" & Chr(34) & "urn:crimsonlogic:tn:schema:xsd:InNonPayment" & Chr(34) & _
            " xmlns:ipt=" & Chr(34) & "urn:crimsonlogic:tn:schema:xsd:InPayment" & Chr(34) & _
            " xmlns:out=" & Chr(34) & "urn:crimsonlogic:tn:schema:xsd:OutwardDeclaration" & Chr(34) & _
            " xmlns:tnp=" & Chr(34) & "urn:crimsonlogic:tn:schema:xsd:TranshipmentMovement" & Chr(34) & _
            " xmlns:coo=" & Chr(34) & "urn:crimsonlogic:tn:schema:xsd:CertificateOfOrigin" & Chr(34) & _
            " dateTime=" & Chr(34) & Date.Now.ToString("yyyyMMddHHmm", System.Globalization.CultureInfo.InvariantCulture) & Chr(34) & _
            " instanceIdentifier=" & Chr(34) & 0 & Chr(34) & ">")
        ' Opened before the Try so the closing tags appended after the Try always have a matching
        ' start tag.
        strXML.Append("<InboundMessage>")

        ' Unlike LoadList, this pass does not touch the progress bar or the caption.
        Try
            Dim objPartyTraderEntry As DictionaryEntry
            Dim objPartyTrader As TradEConnectUC.PartyTrader
            Dim lvItem As ListViewItem
            Me.lvList.AllowColumnReorder = True
            Me.lvList.Sorting = SortOrder.None
            ' If the columns were never created, they are created here with "CR Number" as the
            ' second header. When LoadList runs first, its headers are kept.
            If Me.lvList.Columns.Count = 0 Then
                With Me.lvList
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
                End With
            End If
            ' The rows are rebuilt on every call, so printing replaces whatever the list showed.
            Me.lvList.Items.Clear()

            mobjPartyTraderMgr = TradEConnectUC.PartyTraderMgr.GetInstance()
            Dim iTmp As Integer
            ' One slot per record, as in LoadList.
            Dim lvItems(mobjPartyTraderMgr.Count - 1) As ListViewItem
            iTmp = 0


            lvList.Sorting = SortOrder.None

            For Each objPartyTraderEntry In mobjPartyTraderMgr
                ' Each record gets one PartyTrader element. Its child elements are appended in the
                ' same order as the code below, so moving a block changes the element order in the
                ' file.
                strXML.Append("<PartyTrader>")
                objPartyTrader = DirectCast(objPartyTraderEntry.Value, TradEConnectUC.PartyTrader)

                ' Row text and Tag are set exactly as in LoadList, so Edit and Delete still work
                ' after a print.
                lvItems(iTmp) = New ListViewItem(objPartyTrader.ToString)
                lvItems(iTmp).Tag = objPartyTrader.InhouseShortCode
                lvItems(iTmp).SubItems.Insert(1, New ListViewItem.ListViewSubItem(Nothing, objPartyTrader.CompanyCRNumber))

                ' Written untrimmed, with XML special characters escaped.
                strXML.Append("<cbc:CompanyCRNumber>" & System.Security.SecurityElement.Escape(objPartyTrader.CompanyCRNumber) & "</cbc:CompanyCRNumber>")

                lvItems(iTmp).SubItems.Insert(2, New ListViewItem.ListViewSubItem(Nothing, objPartyTrader.CompanyName1))

                Dim strString As String

                ' Len of Nothing is 0, so a missing name takes the Else branch and writes an empty
                ' element. A value made only of spaces passes this test but trims to nothing, and
                ' it also ends up as an empty element.
                If Len(objPartyTrader.CompanyName1) > 0 Then
                    ' "&" must be replaced first. Otherwise the "&" inside "&lt;" and the other
                    ' entities added later would be escaped again. "A<B & C" becomes "A&lt;B &amp;
                    ' C". Trim applies to the XML text only; the list row keeps the original
                    ' spacing.
                    strString = objPartyTrader.CompanyName1.Replace("&", "&amp;").Trim
                    strString = strString.Replace(Chr(34), "&quot;")
                    strString = strString.Replace("'", "&apos;")
                    strString = strString.Replace("<", "&lt;")
                    strString = strString.Replace(">", "&gt;")

                    strXML.Append("<cbc:CompanyName1>" & strString & "</cbc:CompanyName1>")
                Else
                    ' The element is written even when it has no value, so every PartyTrader
                    ' element contains the same set of names and addresses.
                    strXML.Append("<cbc:CompanyName1></cbc:CompanyName1>")
                End If

                lvItems(iTmp).SubItems.Insert(3, New ListViewItem.ListViewSubItem(Nothing, objPartyTrader.CompanyName2))

                If Len(objPartyTrader.CompanyName2) > 0 Then
                    strString = objPartyTrader.CompanyName2.Replace("&", "&amp;").Trim
                    strString = strString.Replace(Chr(34), "&quot;")
                    strString = strString.Replace("'", "&apos;")
                    strString = strString.Replace("<", "&lt;")
                    strString = strString.Replace(">", "&gt;")

                    strXML.Append("<cbc:CompanyName2>" & strString & "</cbc:CompanyName2>")
                Else
                    strXML.Append("<cbc:CompanyName2></cbc:CompanyName2>")
                End If

                lvItems(iTmp).SubItems.Insert(4, New ListViewItem.ListViewSubItem(Nothing, objPartyTrader.CompanyName3))

                If Len(objPartyTrader.CompanyName3) > 0 Then
                    strString = objPartyTrader.CompanyName3.Replace("&", "&amp;").Trim
                    strString = strString.Replace(Chr(34), "&quot;")
                    strString = strString.Replace("'", "&apos;")
                    strString = strString.Replace("<", "&lt;")
                    strString = strString.Replace(">", "&gt;")

                    strXML.Append("<cbc:CompanyName3>" & strString & "</cbc:CompanyName3>")
                Else
                    strXML.Append("<cbc:CompanyName3></cbc:CompanyName3>")
                End If

                lvItems(iTmp).SubItems.Insert(5, New ListViewItem.ListViewSubItem(Nothing, objPartyTrader.CompanyAddress1))

                If Len(objPartyTrader.CompanyAddress1) > 0 Then
                    strString = objPartyTrader.CompanyAddress1.Replace("&", "&amp;").Trim
                    strString = strString.Replace(Chr(34), "&quot;")
                    strString = strString.Replace("'", "&apos;")
                    strString = strString.Replace("<", "&lt;")
                    strString = strString.Replace(">", "&gt;")

                    strXML.Append("<cbc:CompanyAddress1>" & strString & "</cbc:CompanyAddress1>")
                Else
                    strXML.Append("<cbc:CompanyAddress1></cbc:CompanyAddress1>")
                End If

                lvItems(iTmp).SubItems.Insert(6, New ListViewItem.ListViewSubItem(Nothing, objPartyTrader.CompanyAddress2))

                If Len(objPartyTrader.CompanyAddress2) > 0 Then
                    strString = objPartyTrader.CompanyAddress2.Replace("&", "&amp;").Trim
                    strString = strString.Replace(Chr(34), "&quot;")
                    strString = strString.Replace("'", "&apos;")
                    strString = strString.Replace("<", "&lt;")
                    strString = strString.Replace(">", "&gt;")

                    strXML.Append("<cbc:CompanyAddress2>" & strString & "</cbc:CompanyAddress2>")
                Else
                    strXML.Append("<cbc:CompanyAddress2></cbc:CompanyAddress2>")
                End If

                lvItems(iTmp).SubItems.Insert(7, New ListViewItem.ListViewSubItem(Nothing, objPartyTrader.CompanyAddress3))

                If Len(objPartyTrader.CompanyAddress3) > 0 Then
                    strString = objPartyTrader.CompanyAddress3.Replace("&", "&amp;").Trim
                    strString = strString.Replace(Chr(34), "&quot;")
                    strString = strString.Replace("'", "&apos;")
                    strString = strString.Replace("<", "&lt;")
                    strString = strString.Replace(">", "&gt;")

                    strXML.Append("<cbc:CompanyAddress3>" & strString & "</cbc:CompanyAddress3>")
                Else
                    strXML.Append("<cbc:CompanyAddress3></cbc:CompanyAddress3>")
                End If

                ' The indicator columns, SupplierImporterRelationship and SupplierManufacturerCode
                ' are filled in the list but are not written to the XML.
                lvItems(iTmp).SubItems.Insert(8, New ListViewItem.ListViewSubItem(Nothing, CStr(objPartyTrader.MeIndicator)))
                lvItems(iTmp).SubItems.Insert(9, New ListViewItem.ListViewSubItem(Nothing, objPartyTrader.BGIndicator))
                lvItems(iTmp).SubItems.Insert(10, New ListViewItem.ListViewSubItem(Nothing, CStr(objPartyTrader.InterBankGiroIndicator)))
                lvItems(iTmp).SubItems.Insert(11, New ListViewItem.ListViewSubItem(Nothing, CStr(objPartyTrader.SeaCarrierIndicator)))
                lvItems(iTmp).SubItems.Insert(12, New ListViewItem.ListViewSubItem(Nothing, CStr(objPartyTrader.AirCarrierIndicator)))
                lvItems(iTmp).SubItems.Insert(13, New ListViewItem.ListViewSubItem(Nothing, CStr(objPartyTrader.ConsigneeIndicator)))
                lvItems(iTmp).SubItems.Insert(14, New ListViewItem.ListViewSubItem(Nothing, CStr(objPartyTrader.ImporterIndicator)))
                lvItems(iTmp).SubItems.Insert(15, New ListViewItem.ListViewSubItem(Nothing, CStr(objPartyTrader.ExporterIndicator)))
                lvItems(iTmp).SubItems.Insert(16, New ListViewItem.ListViewSubItem(Nothing, CStr(objPartyTrader.SupplierManufacturerIndicator)))
                lvItems(iTmp).SubItems.Insert(17, New ListViewItem.ListViewSubItem(Nothing, CStr(objPartyTrader.ClaimantIndicator)))
                lvItems(iTmp).SubItems.Insert(18, New ListViewItem.ListViewSubItem(Nothing, CStr(objPartyTrader.EndUserIndicator)))
                lvItems(iTmp).SubItems.Insert(19, New ListViewItem.ListViewSubItem(Nothing, CStr(objPartyTrader.FreightForwarderIndicator)))
                lvItems(iTmp).SubItems.Insert(20, New ListViewItem.ListViewSubItem(Nothing, objPartyTrader.SupplierImporterRelationship))
                lvItems(iTmp).SubItems.Insert(21, New ListViewItem.ListViewSubItem(Nothing, objPartyTrader.SupplierManufacturerCode))
                lvItems(iTmp).SubItems.Insert(22, New ListViewItem.ListViewSubItem(Nothing, objPartyTrader.ContactPersonTitle))

                ' Title, nationality, IC number, phone, fax, mailbox and email are written
                ' untrimmed, with XML special characters escaped.
                strXML.Append("<cbc:ContactPersonTitle>" & System.Security.SecurityElement.Escape(objPartyTrader.ContactPersonTitle) & "</cbc:ContactPersonTitle>")

                lvItems(iTmp).SubItems.Insert(23, New ListViewItem.ListViewSubItem(Nothing, objPartyTrader.ContactPersonName1))

                ' The contact names use the same rules as the company names: replace "&" first,
                ' trim, escape, and write an empty element for an empty value.
                If Len(objPartyTrader.ContactPersonName1) > 0 Then
                    strString = objPartyTrader.ContactPersonName1.Replace("&", "&amp;").Trim
                    strString = strString.Replace(Chr(34), "&quot;")
                    strString = strString.Replace("'", "&apos;")
                    strString = strString.Replace("<", "&lt;")
                    strString = strString.Replace(">", "&gt;")

                    strXML.Append("<cbc:ContactPersonName1>" & strString & "</cbc:ContactPersonName1>")
                Else
                    strXML.Append("<cbc:ContactPersonName1></cbc:ContactPersonName1>")
                End If

                lvItems(iTmp).SubItems.Insert(24, New ListViewItem.ListViewSubItem(Nothing, objPartyTrader.ContactPersonName2))

                If Len(objPartyTrader.ContactPersonName2) > 0 Then
                    strString = objPartyTrader.ContactPersonName2.Replace("&", "&amp;").Trim
                    strString = strString.Replace(Chr(34), "&quot;")
                    strString = strString.Replace("'", "&apos;")
                    strString = strString.Replace("<", "&lt;")
                    strString = strString.Replace(">", "&gt;")

                    strXML.Append("<cbc:ContactPersonName2>" & strString & "</cbc:ContactPersonName2>")
                Else
                    strXML.Append("<cbc:ContactPersonName2></cbc:ContactPersonName2>")
                End If

                lvItems(iTmp).SubItems.Insert(25, New ListViewItem.ListViewSubItem(Nothing, objPartyTrader.ContactPersonName3))

                If Len(objPartyTrader.ContactPersonName3) > 0 Then
                    strString = objPartyTrader.ContactPersonName3.Replace("&", "&amp;").Trim
                    strString = strString.Replace(Chr(34), "&quot;")
                    strString = strString.Replace("'", "&apos;")
                    strString = strString.Replace("<", "&lt;")
                    strString = strString.Replace(">", "&gt;")

                    strXML.Append("<cbc:ContactPersonName3>" & strString & "</cbc:ContactPersonName3>")
                Else
                    strXML.Append("<cbc:ContactPersonName3></cbc:ContactPersonName3>")
                End If
                lvItems(iTmp).SubItems.Insert(26, New ListViewItem.ListViewSubItem(Nothing, objPartyTrader.ContactPersonNationality))

                strXML.Append("<cbc:ContactPersonNationality>" & System.Security.SecurityElement.Escape(objPartyTrader.ContactPersonNationality) & "</cbc:ContactPersonNationality>")
                lvItems(iTmp).SubItems.Insert(27, New ListViewItem.ListViewSubItem(Nothing, objPartyTrader.ContactPersonICNumber))

                strXML.Append("<cbc:ContactPersonICNumber>" & System.Security.SecurityElement.Escape(objPartyTrader.ContactPersonICNumber) & "</cbc:ContactPersonICNumber>")
                lvItems(iTmp).SubItems.Insert(28, New ListViewItem.ListViewSubItem(Nothing, objPartyTrader.ContactPersonTelephoneNumber))

                strXML.Append("<cbc:ContactPersonTelephoneNumber>" & System.Security.SecurityElement.Escape(objPartyTrader.ContactPersonTelephoneNumber) & "</cbc:ContactPersonTelephoneNumber>")
                lvItems(iTmp).SubItems.Insert(29, New ListViewItem.ListViewSubItem(Nothing, objPartyTrader.ContactPersonHandphoneNumber))

                strXML.Append("<cbc:ContactPersonHandphoneNumber>" & System.Security.SecurityElement.Escape(objPartyTrader.ContactPersonHandphoneNumber) & "</cbc:ContactPersonHandphoneNumber>")
                lvItems(iTmp).SubItems.Insert(30, New ListViewItem.ListViewSubItem(Nothing, objPartyTrader.ContactPersonFaxNumber))

                strXML.Append("<cbc:ContactPersonFaxNumber>" & System.Security.SecurityElement.Escape(objPartyTrader.ContactPersonFaxNumber) & "</cbc:ContactPersonFaxNumber>")
                lvItems(iTmp).SubItems.Insert(31, New ListViewItem.ListViewSubItem(Nothing, objPartyTrader.ContactPersonMailbox))

                strXML.Append("<cbc:ContactPersonMailbox>" & System.Security.SecurityElement.Escape(objPartyTrader.ContactPersonMailbox) & "</cbc:ContactPersonMailbox>")
                lvItems(iTmp).SubItems.Insert(32, New ListViewItem.ListViewSubItem(Nothing, objPartyTrader.ContactPersonEmail))

                strXML.Append("<cbc:ContactPersonEmail>" & System.Security.SecurityElement.Escape(objPartyTrader.ContactPersonEmail) & "</cbc:ContactPersonEmail>")
                ' Remarks fills column 33 of the list but has no XML element.
                lvItems(iTmp).SubItems.Insert(33, New ListViewItem.ListViewSubItem(Nothing, objPartyTrader.Remarks))


                ' The index advances only after a record's row and XML are complete. If an
                ' exception interrupts a record, its PartyTrader element is left open in the text
                ' that is still written to the file.
                iTmp = iTmp + 1
                strXML.Append("</PartyTrader>")
            Next

            ' All rows are added at once with a single redraw, as in LoadList.
            Me.lvList.Sorting = SortOrder.None
            Me.lvList.BeginUpdate()
            Me.lvList.Items.AddRange(lvItems)
            Me.lvList.EndUpdate()

        Catch exp As Exception
            MessageBox.Show("TradEConnect Error: " & exp.Message & ". Error has been logged", "Party Trader Code Panel")
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then CLordExceptionEvent.LogNoPrompt(exp)
            ErrorDatabase.LogException(exp)
        End Try

        ' Appended after the Try, so the document's outer elements are closed even after a
        ' failure.
        strXML.Append("</InboundMessage></NewTradenetDeclaration>")

        Dim streamwriter As StreamWriter
        Dim strFile As String = "PartyTrader.xml"

        ' The file name is appended to getDatabaseDirectory() without a separator, so that
        ' directory string must end with one. The StreamWriter(path) constructor writes UTF-8,
        ' which matches the encoding declared in the header, and replaces any existing file.
        streamwriter = New StreamWriter(CLordRegReader.getDatabaseDirectory() & strFile)
        ' The whole document is built in memory and written in one call.
        streamwriter.Write(strXML.ToString)
        streamwriter.Close()
    End Sub

    ''' <summary>
    ''' Builds the data for the UEN report. It returns a new DataSet with a one-row header table and
    ''' one row per record in tblUENPartyTrader. If an exception occurs, the error is shown and
    ''' logged, and the DataSet is returned holding whatever tables and rows were built before the
    ''' failure.
    ''' </summary>
    Public Function LoadUENPartyTraderReport() As DataSet
        Dim ds As New DataSet

        Try

            Dim mobjConfiguration As Configurations
            Dim objPartyTraderEntry As DictionaryEntry
            Dim objPartyTrader As TradEConnectUC.PartyTrader
            Dim dt, dtHeader As New DataTable
            Dim dr As DataRow
            Dim strCompanyName As String = ""

            ' Takes company details from the first entry of a new Configurations(True).
            mobjConfiguration = New Configurations(True)

            If Not mobjConfiguration Is Nothing Then
                ' The two name parts are joined with no space between them. "ABC" and "Trading"
                ' become "ABCTrading".
                strCompanyName = mobjConfiguration(0).CompanyName1 & mobjConfiguration(0).CompanyName2
            End If

            If ds.Tables.Contains("tblPartyHeader") Then
                ds.Tables.Remove("tblPartyHeader")
                ds.AcceptChanges()
            End If

            ' Header table: one row with the CR number, the company name, a fixed title and the
            ' user ID.
            dtHeader = ds.Tables.Add("tblPartyHeader")
            dtHeader.Columns.Add("CRNumber", System.Type.GetType("System.String"))
            dtHeader.Columns.Add("CompanyName", System.Type.GetType("System.String"))
            dtHeader.Columns.Add("Header", System.Type.GetType("System.String"))
            dtHeader.Columns.Add("UserID", System.Type.GetType("System.String"))
            ' The header row takes its CR number and user ID from pstrCRNumber and pstrUserID.
            dr = dtHeader.NewRow
            dr.Item("CRNumber") = pstrCRNumber
            dr.Item("CompanyName") = strCompanyName
            dr.Item("Header") = "UNIQUE ENTITY NUMBER (UEN)"
            dr.Item("UserID") = pstrUserID
            dtHeader.Rows.Add(dr)

            If ds.Tables.Contains("tblUENPartyTrader") Then
                ds.Tables.Remove("tblUENPartyTrader")
                ds.AcceptChanges()
            End If

            ' Detail table holding one row per record from the manager.
            dt = ds.Tables.Add("tblUENPartyTrader")

            ' Refetched here so the report uses the manager instance the other loaders use.
            mobjPartyTraderMgr = TradEConnectUC.PartyTraderMgr.GetInstance()

            ' The detail columns cover the CR number, names, addresses and contact details.
            ' Indicators, contact title and remarks are not part of the report data.
            dt.Columns.Add("ReportHeader", System.Type.GetType("System.String"))
            dt.Columns.Add("CompanyCRNumber", System.Type.GetType("System.String"))
            dt.Columns.Add("CompanyName1", System.Type.GetType("System.String"))
            dt.Columns.Add("CompanyName2", System.Type.GetType("System.String"))
            dt.Columns.Add("CompanyName3", System.Type.GetType("System.String"))
            dt.Columns.Add("CompanyAddress1", System.Type.GetType("System.String"))
            dt.Columns.Add("CompanyAddress2", System.Type.GetType("System.String"))
            dt.Columns.Add("CompanyAddress3", System.Type.GetType("System.String"))
            dt.Columns.Add("ContactPersonName1", System.Type.GetType("System.String"))
            dt.Columns.Add("ContactPersonName2", System.Type.GetType("System.String"))
            dt.Columns.Add("ContactPersonName3", System.Type.GetType("System.String"))
            dt.Columns.Add("ContactPersonNationality", System.Type.GetType("System.String"))
            dt.Columns.Add("ContactPersonICNumber", System.Type.GetType("System.String"))
            dt.Columns.Add("ContactPersonTelephoneNumber", System.Type.GetType("System.String"))
            dt.Columns.Add("ContactPersonHandphoneNumber", System.Type.GetType("System.String"))
            dt.Columns.Add("ContactPersonFaxNumber", System.Type.GetType("System.String"))
            dt.Columns.Add("ContactPersonMailbox", System.Type.GetType("System.String"))
            dt.Columns.Add("ContactPersonEmail", System.Type.GetType("System.String"))

            ' Rows are added in the manager's enumeration order, the same order LoadList uses.
            For Each objPartyTraderEntry In mobjPartyTraderMgr
                objPartyTrader = DirectCast(objPartyTraderEntry.Value, TradEConnectUC.PartyTrader)
                dr = dt.NewRow

                ' Values are copied as they are, with no trimming or escaping, unlike the XML
                ' export.
                dr.Item("CompanyCRNumber") = objPartyTrader.CompanyCRNumber
                dr.Item("CompanyName1") = objPartyTrader.CompanyName1
                dr.Item("CompanyName2") = objPartyTrader.CompanyName2
                dr.Item("CompanyName3") = objPartyTrader.CompanyName3
                dr.Item("CompanyAddress1") = objPartyTrader.CompanyAddress1
                dr.Item("CompanyAddress2") = objPartyTrader.CompanyAddress2
                dr.Item("CompanyAddress3") = objPartyTrader.CompanyAddress3
                dr.Item("ContactPersonName1") = objPartyTrader.ContactPersonName1
                dr.Item("ContactPersonName2") = objPartyTrader.ContactPersonName2
                dr.Item("ContactPersonName3") = objPartyTrader.ContactPersonName3
                dr.Item("ContactPersonNationality") = objPartyTrader.ContactPersonNationality
                dr.Item("ContactPersonICNumber") = objPartyTrader.ContactPersonICNumber
                dr.Item("ContactPersonTelephoneNumber") = objPartyTrader.ContactPersonTelephoneNumber
                dr.Item("ContactPersonHandphoneNumber") = objPartyTrader.ContactPersonHandphoneNumber
                dr.Item("ContactPersonFaxNumber") = objPartyTrader.ContactPersonFaxNumber
                dr.Item("ContactPersonMailbox") = objPartyTrader.ContactPersonMailbox
                dr.Item("ContactPersonEmail") = objPartyTrader.ContactPersonEmail

                dt.Rows.Add(dr)

            Next

        Catch exp As Exception
            MessageBox.Show("TradEConnect Error: " & exp.Message & ". Error has been logged", "Party Trader Code Panel")
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then CLordExceptionEvent.LogNoPrompt(exp)
            ErrorDatabase.LogException(exp)
        End Try

        ' The caller receives the DataSet even after a failure, so it can hold fewer rows than the
        ' manager.
        Return ds
    End Function

    ''' <summary>
    ''' Applies a profile change to the manager and the list. Add registers the record and appends a
    ''' row. Update rewrites columns 1 to 33 of the first row whose Tag matches InhouseShortCode;
    ''' column 0 is left as it was. Any exception sets mbolItemExisted, is shown and logged, and
    ''' skips the caption update.
    ''' </summary>
    Public Sub ObjectHasChange(ByVal sender As Object, ByVal e As TradEConnectUC.ChangedEventArgs)
        ' Both branches rely on column order 0 to 33 matching LoadList, so changing columns means
        ' changing LoadList, LoadUENPartyTraderXML and both branches here together.
        Try
            Dim lvItem As ListViewItem
            Dim objPartyTrader As TradEConnectUC.PartyTrader

            ' The sender must be a PartyTrader. Anything else makes DirectCast throw, and the
            ' catch block handles it.
            objPartyTrader = DirectCast(sender, TradEConnectUC.PartyTrader)
            Select Case e.Change
                Case TradEConnectUC.ChangedEventArgs.eChange.Add
                    ' The record is added to the manager before the row is built. If this Add
                    ' throws, no row is appended and the count is not refreshed.
                    mobjPartyTraderMgr.Add(objPartyTrader)
                    ' Built with the same text and Tag as LoadList, so the new row can be edited
                    ' or deleted straight away.
                    lvItem = New ListViewItem(objPartyTrader.ToString)
                    lvItem.Tag = objPartyTrader.InhouseShortCode
                    ' Subitems are appended in column order 1 to 33 after the text at index 0. The
                    ' sequence must stay in step with the headers.
                    lvItem.SubItems.Add(objPartyTrader.CompanyCRNumber)
                    lvItem.SubItems.Add(objPartyTrader.CompanyName1)
                    lvItem.SubItems.Add(objPartyTrader.CompanyName2)
                    lvItem.SubItems.Add(objPartyTrader.CompanyName3)
                    lvItem.SubItems.Add(objPartyTrader.CompanyAddress1)
                    lvItem.SubItems.Add(objPartyTrader.CompanyAddress2)
                    lvItem.SubItems.Add(objPartyTrader.CompanyAddress3)
                    lvItem.SubItems.Add(CStr(objPartyTrader.MeIndicator))
                    lvItem.SubItems.Add(objPartyTrader.BGIndicator)
                    lvItem.SubItems.Add(CStr(objPartyTrader.InterBankGiroIndicator))
                    lvItem.SubItems.Add(CStr(objPartyTrader.SeaCarrierIndicator))
                    lvItem.SubItems.Add(CStr(objPartyTrader.AirCarrierIndicator))
                    lvItem.SubItems.Add(CStr(objPartyTrader.ConsigneeIndicator))
                    lvItem.SubItems.Add(CStr(objPartyTrader.ImporterIndicator))
                    lvItem.SubItems.Add(CStr(objPartyTrader.ExporterIndicator))
                    lvItem.SubItems.Add(CStr(objPartyTrader.SupplierManufacturerIndicator))
                    lvItem.SubItems.Add(CStr(objPartyTrader.ClaimantIndicator))
                    lvItem.SubItems.Add(CStr(objPartyTrader.EndUserIndicator))
                    lvItem.SubItems.Add(CStr(objPartyTrader.FreightForwarderIndicator))
                    lvItem.SubItems.Add(objPartyTrader.SupplierImporterRelationship)
                    lvItem.SubItems.Add(objPartyTrader.SupplierManufacturerCode)
                    lvItem.SubItems.Add(objPartyTrader.ContactPersonTitle)
                    lvItem.SubItems.Add(objPartyTrader.ContactPersonName1)
                    lvItem.SubItems.Add(objPartyTrader.ContactPersonName2)
                    lvItem.SubItems.Add(objPartyTrader.ContactPersonName3)
                    lvItem.SubItems.Add(objPartyTrader.ContactPersonNationality)
                    lvItem.SubItems.Add(objPartyTrader.ContactPersonICNumber)
                    lvItem.SubItems.Add(objPartyTrader.ContactPersonTelephoneNumber)
                    lvItem.SubItems.Add(objPartyTrader.ContactPersonHandphoneNumber)
                    lvItem.SubItems.Add(objPartyTrader.ContactPersonFaxNumber)
                    lvItem.SubItems.Add(objPartyTrader.ContactPersonMailbox)
                    lvItem.SubItems.Add(objPartyTrader.ContactPersonEmail)
                    lvItem.SubItems.Add(objPartyTrader.Remarks)
                    ' The new row is appended at the end of the list.
                    Me.lvList.Items.Add(lvItem)
                ' The search covers only the rows in lvList. The manager is not touched here.
                Case TradEConnectUC.ChangedEventArgs.eChange.Update
                    For Each lvItem In Me.lvList.Items
                        ' Tag is converted to a string before the comparison, so a Nothing Tag
                        ' compares as an empty string. If no row matches, nothing changes, but the
                        ' caption is still refreshed.
                        If Convert.ToString(lvItem.Tag) = objPartyTrader.InhouseShortCode Then
                            lvItem.SubItems(1).Text = objPartyTrader.CompanyCRNumber
                            lvItem.SubItems(2).Text = objPartyTrader.CompanyName1
                            lvItem.SubItems(3).Text = objPartyTrader.CompanyName2
                            lvItem.SubItems(4).Text = objPartyTrader.CompanyName3
                            lvItem.SubItems(5).Text = objPartyTrader.CompanyAddress1
                            lvItem.SubItems(6).Text = objPartyTrader.CompanyAddress2
                            lvItem.SubItems(7).Text = objPartyTrader.CompanyAddress3
                            ' Indicators are shown through Convert.ToBoolean(...).ToString, so
                            ' each cell reads "True" or "False". For example, a value of 1 shows
                            ' "True".
                            lvItem.SubItems(8).Text = Convert.ToBoolean(objPartyTrader.MeIndicator).ToString
                            lvItem.SubItems(9).Text = objPartyTrader.BGIndicator
                            lvItem.SubItems(10).Text = Convert.ToBoolean(objPartyTrader.InterBankGiroIndicator).ToString
                            lvItem.SubItems(11).Text = Convert.ToBoolean(objPartyTrader.SeaCarrierIndicator).ToString
                            lvItem.SubItems(12).Text = Convert.ToBoolean(objPartyTrader.AirCarrierIndicator).ToString
                            lvItem.SubItems(13).Text = Convert.ToBoolean(objPartyTrader.ConsigneeIndicator).ToString
                            lvItem.SubItems(14).Text = Convert.ToBoolean(objPartyTrader.ImporterIndicator).ToString
                            lvItem.SubItems(15).Text = Convert.ToBoolean(objPartyTrader.ExporterIndicator).ToString
                            lvItem.SubItems(16).Text = Convert.ToBoolean(objPartyTrader.SupplierManufacturerIndicator).ToString
                            lvItem.SubItems(17).Text = Convert.ToBoolean(objPartyTrader.ClaimantIndicator).ToString
                            lvItem.SubItems(18).Text = Convert.ToBoolean(objPartyTrader.EndUserIndicator).ToString
                            lvItem.SubItems(19).Text = Convert.ToBoolean(objPartyTrader.FreightForwarderIndicator).ToString
                            lvItem.SubItems(20).Text = objPartyTrader.SupplierImporterRelationship
                            lvItem.SubItems(21).Text = objPartyTrader.SupplierManufacturerCode
                            lvItem.SubItems(22).Text = objPartyTrader.ContactPersonTitle
                            lvItem.SubItems(23).Text = objPartyTrader.ContactPersonName1
                            lvItem.SubItems(24).Text = objPartyTrader.ContactPersonName2
                            lvItem.SubItems(25).Text = objPartyTrader.ContactPersonName3
                            lvItem.SubItems(26).Text = objPartyTrader.ContactPersonNationality
                            lvItem.SubItems(27).Text = objPartyTrader.ContactPersonICNumber
                            lvItem.SubItems(28).Text = objPartyTrader.ContactPersonTelephoneNumber
                            lvItem.SubItems(29).Text = objPartyTrader.ContactPersonHandphoneNumber
                            lvItem.SubItems(30).Text = objPartyTrader.ContactPersonFaxNumber
                            lvItem.SubItems(31).Text = objPartyTrader.ContactPersonMailbox
                            lvItem.SubItems(32).Text = objPartyTrader.ContactPersonEmail
                            lvItem.SubItems(33).Text = objPartyTrader.Remarks
                            ' Exit Select leaves both the loop and the Select, so at most one row
                            ' is updated and control continues to the caption update.
                            Exit Select
                        End If
                    Next
            End Select

            ' Runs for both Add and Update. After an Add the count grows by one. For example, 4
            ' records become "Total Record Found : 5".
            PaneCaption2.Caption = "UEN Party/Trader Profile |                                                                                            Total Record Found : " & mobjPartyTraderMgr.Count
        Catch exp As Exception
            ' The flag is set only on failure and is never reset in this pane.
            mbolItemExisted = True
            MessageBox.Show("TradEConnect Error: " & exp.Message & ". Error has been logged", "Party Trader Code Panel")
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then CLordExceptionEvent.LogNoPrompt(exp)
            ErrorDatabase.LogException(exp)
        End Try
    End Sub

#Region "mfrmPartyTrader Events"

    ''' <summary>
    ''' Clears the reference once the form closes, so a later Add or Edit creates a new form.
    ''' </summary>
    Private Sub mfrmPartyTrader_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles mfrmPartyTrader.Closed
        mfrmPartyTrader = Nothing
    End Sub

    ''' <summary>
    ''' Raised by the record currently assigned to mobjPartyTrader.
    ''' </summary>
    Private Sub mobjPartyTrader_ObjectChanged(ByVal sender As Object, ByVal e As TradEConnectUC.ChangedEventArgs) Handles mobjPartyTrader.ObjectChanged
        ObjectHasChange(sender, e)
    End Sub

#End Region

#Region "Add and Edit"
    ''' <summary>Opens the edit form on a new record; its Save reaches ObjectHasChange through ObjectChanged.</summary>
    Protected Overrides Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' A fresh object for each Add. Assigning it to the WithEvents field hooks its
        ' ObjectChanged event before the form opens.
        mobjPartyTrader = New TradEConnectUC.PartyTrader
        mfrmPartyTrader = New PartyTrader.frmPartyTrader(mobjPartyTrader)
        ' Modal, so the Add event, if one is raised, is handled before this method returns.
        mfrmPartyTrader.ShowDialog()
    End Sub

    ''' <summary>Opens the edit form on the selected record; its Update reaches ObjectHasChange through ObjectChanged.</summary>
    Protected Overrides Sub EditButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Without a selection there is no key to look up, so the handler returns.
        If lvList.SelectedItems.Count = 0 Then Exit Sub
        ' The Tag key picks the record from the manager. Because that record becomes the
        ' WithEvents field, its Update event is handled by ObjectHasChange.
        mobjPartyTrader = mobjPartyTraderMgr.Item(lvList.SelectedItems(0).Tag)
        mfrmPartyTrader = New PartyTrader.frmPartyTrader(mobjPartyTrader)
        ' Modal. The row is updated through ObjectChanged while the form is open or as it saves.
        mfrmPartyTrader.ShowDialog()
    End Sub
#End Region
End Class
