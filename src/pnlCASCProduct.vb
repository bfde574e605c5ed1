' Maintains CASC product-code link records in a ListView pane, with add, edit and delete. LoadList
' fills the list from the shared CASCProductLinkHSMgr. It tags each row with InhouseShortCode
' joined to CASCProductCode, and the manager uses that same key for Item and Remove. Add and Edit
' open frmCASCProductCode on an object held in a WithEvents field, so that object's ObjectChanged
' event returns to ObjectHasChange, which appends or refreshes the matching row. The column order
' built in LoadList must match the subitem positions written in ObjectHasChange. Each path shows
' its errors to the user and logs them.
Imports TradEConnectUC
Imports CASCProductCode
Imports CLord.Utilities
Imports PartyTrader
Imports TradEConnectDC

Public Class pnlCASCProduct
    Inherits CLord.Windows.Control.Base.PaneRight


    ''' <summary>
    ''' Declared WithEvents so that assigning a new record here also subscribes to its ObjectChanged
    ''' event; the most recently opened record is the one whose changes reach the list.
    ''' </summary>
    Private WithEvents mobjCASCProduct As TradEConnectUC.CASCProductLinkHS
    ''' <summary>
    ''' Held WithEvents only to catch Closed, which clears this reference once the dialog is gone.
    ''' </summary>
    Private WithEvents mfrmCASCProduct As frmCASCProductCode

    ''' <summary>
    ''' Shared record manager, fetched in LoadList and keyed by InhouseShortCode &amp;
    ''' CASCProductCode; delete, edit and ObjectHasChange all use it, so LoadList must run before
    ''' any of them.
    ''' </summary>
    Private mobjCASCProductMgr As CASCProductLinkHSMgr
    Private mobjSingaporePlace As TradEConnectUC.SingaporePlace
    Private mobjSingaporePlaceMgr As TradEConnectUC.SingaporePlaceMgr
    ''' <summary>
    ''' Starts as a private bar so LoadList can run before a host supplies one through
    ''' MainProgressBar; the setter swaps in the host's bar.
    ''' </summary>
    Private mobjProgressBar As New ProgressBar
    Private mbolItemExisted As Boolean = False
    Private mbolCASCProductState As Boolean

    ''' <summary>
    ''' Besides building the designer controls, the constructor routes the Add button's clicks to
    ''' the overridden btnAdd_Click.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        AddHandler btnAdd.Click, AddressOf btnAdd_Click
    End Sub

    ''' <summary>
    ''' The index parameter has the same name as the field, so the setter needs Me. to store Value
    ''' in the field and not in the parameter.
    ''' </summary>
    Default Public WriteOnly Property SingaporePlace(ByVal mobjSingaporePlace As TradEConnectUC.SingaporePlace) As TradEConnectUC.SingaporePlace
        Set(ByVal Value As TradEConnectUC.SingaporePlace)
            Me.mobjSingaporePlace = Value
        End Set
    End Property
    Public WriteOnly Property SingaporePlaceMgr(ByVal mobjSingaporePlaceMgr As TradEConnectUC.SingaporePlaceMgr) As TradEConnectUC.SingaporePlaceMgr
        Set(ByVal Value As TradEConnectUC.SingaporePlaceMgr)
            Me.mobjSingaporePlaceMgr = Value
        End Set
    End Property

    ''' <summary>
    ''' Replaces the default bar, so LoadList reports progress on the host's bar instead.
    ''' </summary>
    Public WriteOnly Property MainProgressBar() As ProgressBar
        Set(ByVal Value As ProgressBar)
            mobjProgressBar = Value
        End Set
    End Property

    ''' <summary>
    ''' Plain stored flag that is read and written with no other side effects in this class.
    ''' </summary>
    Public Property CASCProductState() As Boolean
        Get
            Return mbolCASCProductState
        End Get
        Set(ByVal Value As Boolean)
            mbolCASCProductState = Value
        End Set
    End Property

#Region " My Event Area "

    ''' <summary>
    ''' Context-menu entries reuse the button handlers, passing the matching button as sender and
    ''' EventArgs.Empty, so menu and button follow the same path.
    ''' </summary>
    Private Sub AddNewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddNewToolStripMenuItem.Click
        btnAdd_Click(btnAdd, EventArgs.Empty)
    End Sub

    Private Sub EditToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditToolStripMenuItem.Click
        EditButton_Click(btnEdit, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Deletes the selected records. A single selection asks for confirmation and updates the total
    ''' in the caption. With several selected, every one is deleted without a prompt.
    ''' </summary>
    Protected Overrides Sub DeleteButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim objResult As DialogResult
        Dim objCASCProduct As CASCProductLinkHS
        Dim objItem As ListViewItem
        Try
            If lvList.SelectedItems.Count = 1 Then
                ' The row Tag holds the composite key, so the same string finds the record here
                ' and removes it from the manager below.
                objCASCProduct = mobjCASCProductMgr.Item(lvList.SelectedItems(0).Tag)
                objResult = MessageBox.Show("Do you want to delete the '" & objCASCProduct.CASCProductCode & "' CASC Product Code?", "Confirm Delete", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If objResult = DialogResult.Yes Then
                    ' Order matters: the record is deleted first, then dropped from the manager
                    ' under the same key, then its row is removed. If Delete throws, the manager
                    ' and the list stay unchanged for that record.
                    objCASCProduct.Delete()
                    ' The key is rebuilt from the record's fields. For example, "HS01" and "C123"
                    ' give "HS01C123", matching the Tag written in LoadList and ObjectHasChange.
                    mobjCASCProductMgr.Remove(objCASCProduct.InhouseShortCode & objCASCProduct.CASCProductCode)
                    lvList.SelectedItems(0).Remove()
                    PaneCaption2.Caption = "CASC Product Code |                                                                                                   Total Record Found : " & lvList.Items.Count.ToString
                End If

            ElseIf lvList.SelectedItems.Count > 1 Then

                For Each objItem In lvList.SelectedItems
                    objCASCProduct = mobjCASCProductMgr.Item(objItem.Tag)
                    objCASCProduct.Delete()
                    mobjCASCProductMgr.Remove(objCASCProduct.InhouseShortCode & objCASCProduct.CASCProductCode)
                    objItem.Remove()
                Next
            End If
        Catch ex As Exception
            ' Every failure is shown and written to ErrorDatabase. The extra LogNoPrompt call runs
            ' only when the current user is in the Windows Administrator role.
            MessageBox.Show("TradEConnect Error: " & ex.Message & ". Error has been logged", " CASC Product Code")
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CLordExceptionEvent.LogNoPrompt(ex)
            End If
            ErrorDatabase.LogException(ex)
        End Try
    End Sub

    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        DeleteButton_Click(btnDelete, EventArgs.Empty)
    End Sub

    Private Sub btnFilters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFilters.Click

    End Sub

    ''' <summary>
    ''' Opens the context menu on a right click, at the click point relative to the list, offset by
    ''' the list's display rectangle origin.
    ''' </summary>
    Private Sub lvList_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvList.MouseClick
        If lvList.Items.Count = -1 Then Exit Sub
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim objPosition As Point = lvList.DisplayRectangle.Location
            objPosition.X += e.X
            objPosition.Y += e.Y
            ContextMenuStrip1.Show(lvList, objPosition)
        End If
    End Sub

#End Region

#Region "My Member Area"

    ''' <summary>
    ''' Sets the pane captions, disables the Duplicate, Print and Filters buttons, and calls
    ''' GetInstanceRefresh on the shared manager; LoadList later reads the manager through
    ''' GetInstance.
    ''' </summary>
    Public Sub LoadTitle()
        btnDuplicate.Enabled = False
        btnPrint.Enabled = False
        btnFilters.Enabled = False
        PaneCaption1.Caption = "Maintenance - CASC Product Code"
        PaneCaption2.Caption = "CASC Product Code"
        TradEConnectUC.CASCProductLinkHSMgr.GetInstanceRefresh()
    End Sub

    ''' <summary>
    ''' Rebuilds the whole list from the manager: columns once, rows every time, then sorting
    ''' through the column handler and updating the record count.
    ''' </summary>
    Public Sub LoadList()
        Dim lvwColumn As System.Windows.Forms.ColumnClickEventArgs
        Dim lstItems() As System.Windows.Forms.ListViewItem
        Dim mobjCASCProduct As CASCProductLinkHS
        Dim objDct As DictionaryEntry

        Try
#Region " Progress Bar "
            ' The bar runs from 0 to the record count in steps of 1, so each record moves it one
            ' step and the last one fills it.
            mobjProgressBar.Visible = True
            mobjProgressBar.Step = 1
            mobjProgressBar.Value = 0

            lvList.AllowColumnReorder = True
            lvList.Sorting = System.Windows.Forms.SortOrder.Ascending

#End Region

            With lvList
                ' Columns are added only on the first load, so later reloads keep the user's
                ' reordered layout. Indexes 0 to 21 here must line up with the subitem positions
                ' used below and in ObjectHasChange.
                If .Columns.Count = 0 Then
                    .Columns.Add("Tag", 80, HorizontalAlignment.Left)
                    .Columns.Add("CASC Product Code", 120, HorizontalAlignment.Left)
                    .Columns.Add("CASC Product Quantity", 120, HorizontalAlignment.Left)
                    .Columns.Add("CASC Product UOM", 100, HorizontalAlignment.Left)
                    .Columns.Add("HS Short Code", 120, HorizontalAlignment.Left)
                    .Columns.Add("Description", 500, HorizontalAlignment.Left)
                    .Columns.Add("ReleaseNumber", 100, HorizontalAlignment.Left)
                    .Columns.Add("ReleaseDate", 100, HorizontalAlignment.Left)
                    .Columns.Add("PreviousReleaseNumber", 100, HorizontalAlignment.Left)
                    .Columns.Add("PreviousReleaseDate", 100, HorizontalAlignment.Left)
                    .Columns.Add("ReferenceID", 150, HorizontalAlignment.Left)
                    .Columns.Add("Import_Indicator", 100, HorizontalAlignment.Left)
                    .Columns.Add("Export_Indicator", 100, HorizontalAlignment.Left)
                    .Columns.Add("Transhipment_Indicator", 100, HorizontalAlignment.Left)
                    .Columns.Add("IM_Control_Departement", 120, HorizontalAlignment.Left)
                    .Columns.Add("EX_Control_Departement", 120, HorizontalAlignment.Left)
                    .Columns.Add("TP_Control_Departement", 120, HorizontalAlignment.Left)
                    .Columns.Add("IM_CD_Description", 500, HorizontalAlignment.Left)
                    .Columns.Add("EX_CD_Description", 500, HorizontalAlignment.Left)
                    .Columns.Add("TP_CD_Description", 500, HorizontalAlignment.Left)
                    .Columns.Add("EffectiveDate", 100, HorizontalAlignment.Left)
                    .Columns.Add("ExpiryDate", 100, HorizontalAlignment.Left)
                End If
            End With
            ' Old rows are cleared before refilling, so reloading does not duplicate entries.
            lvList.Items.Clear()

            mobjCASCProductMgr = CASCProductLinkHSMgr.GetInstance

            mobjProgressBar.Maximum = mobjCASCProductMgr.Count
            ' Sized to the record count. With 0 records, ReDim(-1) gives an empty array and
            ' AddRange then adds nothing.
            ReDim lstItems(mobjCASCProductMgr.Count - 1)

            Dim intCount As Integer
            intCount = 0
            For Each objDct In mobjCASCProductMgr
                mobjCASCProduct = objDct.Value
                ' A new ListViewItem already holds subitem 0 (the ToString text shown under
                ' "Tag"), so the inserts at 1 through 21 land in order at the end, one per column.
                lstItems(intCount) = New ListViewItem(mobjCASCProduct.ToString)
                ' Composite key that links this row back to its manager entry, for edit, delete
                ' and update lookups.
                lstItems(intCount).Tag = mobjCASCProduct.InhouseShortCode & mobjCASCProduct.CASCProductCode
                lstItems(intCount).SubItems.Insert(1, New ListViewItem.ListViewSubItem(Nothing, mobjCASCProduct.CASCProductCode))
                lstItems(intCount).SubItems.Insert(2, New ListViewItem.ListViewSubItem(Nothing, mobjCASCProduct.CASCProductQuantity))
                lstItems(intCount).SubItems.Insert(3, New ListViewItem.ListViewSubItem(Nothing, mobjCASCProduct.CASCProductUOM))
                lstItems(intCount).SubItems.Insert(4, New ListViewItem.ListViewSubItem(Nothing, mobjCASCProduct.InhouseShortCode))
                lstItems(intCount).SubItems.Insert(5, New ListViewItem.ListViewSubItem(Nothing, mobjCASCProduct.Description1))
                lstItems(intCount).SubItems.Insert(6, New ListViewItem.ListViewSubItem(Nothing, mobjCASCProduct.ReleaseNumber))
                lstItems(intCount).SubItems.Insert(7, New ListViewItem.ListViewSubItem(Nothing, mobjCASCProduct.ReleaseDate))
                lstItems(intCount).SubItems.Insert(8, New ListViewItem.ListViewSubItem(Nothing, mobjCASCProduct.PreviousReleaseNumber))
                lstItems(intCount).SubItems.Insert(9, New ListViewItem.ListViewSubItem(Nothing, mobjCASCProduct.PreviousReleaseDate))
                lstItems(intCount).SubItems.Insert(10, New ListViewItem.ListViewSubItem(Nothing, mobjCASCProduct.ReferenceID))
                lstItems(intCount).SubItems.Insert(11, New ListViewItem.ListViewSubItem(Nothing, mobjCASCProduct.ImportIndicator))
                lstItems(intCount).SubItems.Insert(12, New ListViewItem.ListViewSubItem(Nothing, mobjCASCProduct.ExportIndicator))
                lstItems(intCount).SubItems.Insert(13, New ListViewItem.ListViewSubItem(Nothing, mobjCASCProduct.TranshipmentIndicator))
                lstItems(intCount).SubItems.Insert(14, New ListViewItem.ListViewSubItem(Nothing, mobjCASCProduct.IMControlDepartement))
                lstItems(intCount).SubItems.Insert(15, New ListViewItem.ListViewSubItem(Nothing, mobjCASCProduct.EXControlDepartement))
                lstItems(intCount).SubItems.Insert(16, New ListViewItem.ListViewSubItem(Nothing, mobjCASCProduct.TPControlDepartement))
                lstItems(intCount).SubItems.Insert(17, New ListViewItem.ListViewSubItem(Nothing, mobjCASCProduct.IMCDDescription))
                lstItems(intCount).SubItems.Insert(18, New ListViewItem.ListViewSubItem(Nothing, mobjCASCProduct.EXCDDescription))
                lstItems(intCount).SubItems.Insert(19, New ListViewItem.ListViewSubItem(Nothing, mobjCASCProduct.TPCDDescription))
                lstItems(intCount).SubItems.Insert(20, New ListViewItem.ListViewSubItem(Nothing, mobjCASCProduct.EffectiveDate))
                lstItems(intCount).SubItems.Insert(21, New ListViewItem.ListViewSubItem(Nothing, mobjCASCProduct.ExpiryDate))

                intCount += 1

                mobjProgressBar.PerformStep()
            Next
            ' All rows are added in one batch between BeginUpdate and EndUpdate, so the control
            ' does not repaint for each row.
            lvList.BeginUpdate()
            lvList.Items.AddRange(lstItems)
            lvList.EndUpdate()

            ' Sends a click on column 0 through the list's column-click handler once the rows are
            ' in place.
            lvwColumn = New System.Windows.Forms.ColumnClickEventArgs(0)

            lvList_ColumnClick(lvList, lvwColumn)

            mobjProgressBar.Visible = False
            lvList.Focus()

            ' The total comes from the manager's count, which equals the number of rows just
            ' added.
            PaneCaption2.Caption = "CASC Product Code |                                                                                                   Total Record Found : " & mobjCASCProductMgr.Count
        Catch ex As Exception
            MessageBox.Show("TradEConnect Error: " & ex.Message & ". Error has been logged", " CASC Product Code Panel")
            ' The bar is hidden on failure as well, so it is not left visible partway through.
            mobjProgressBar.Visible = False
            If My.User.IsInRole((ApplicationServices.BuiltInRole.Administrator)) Then
                CLordExceptionEvent.LogNoPrompt(ex)
            End If
            ErrorDatabase.LogException(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Handler for a record's ObjectChanged event. Add puts the record into the manager and appends
    ''' a row. Update rewrites the row whose Tag matches the record's key. Any other change kind
    ''' only refreshes the caption.
    ''' </summary>
    Public Sub ObjectHasChange(ByVal sender As Object, ByVal e As ChangedEventArgs)
        Try

            Dim mobjCASCProduct As TradEConnectUC.CASCProductLinkHS
            Dim lviContainer As ListViewItem

            ' The sender is the changed record; the assignment converts it to the record type, and
            ' a different type throws into the Catch below.
            mobjCASCProduct = sender

            Select Case e.Change
                Case ChangedEventArgs.eChange.Add
                    mobjCASCProductMgr.Add(mobjCASCProduct)
                    lviContainer = New ListViewItem(mobjCASCProduct.ToString)
                    lviContainer.Tag = mobjCASCProduct.InhouseShortCode & mobjCASCProduct.CASCProductCode
                    ' SubItems.Add appends after subitem 0, giving positions 1 to 21 in the same
                    ' column order that LoadList inserts.
                    lviContainer.SubItems.Add(mobjCASCProduct.CASCProductCode)
                    lviContainer.SubItems.Add(mobjCASCProduct.CASCProductQuantity)
                    lviContainer.SubItems.Add(mobjCASCProduct.CASCProductUOM)
                    lviContainer.SubItems.Add(mobjCASCProduct.InhouseShortCode)
                    lviContainer.SubItems.Add(mobjCASCProduct.Description1)
                    lviContainer.SubItems.Add(mobjCASCProduct.ReleaseNumber)
                    lviContainer.SubItems.Add(mobjCASCProduct.ReleaseDate)
                    lviContainer.SubItems.Add(mobjCASCProduct.PreviousReleaseNumber)
                    lviContainer.SubItems.Add(mobjCASCProduct.PreviousReleaseDate)
                    lviContainer.SubItems.Add(mobjCASCProduct.ReferenceID)
                    lviContainer.SubItems.Add(mobjCASCProduct.ImportIndicator)
                    lviContainer.SubItems.Add(mobjCASCProduct.ExportIndicator)
                    lviContainer.SubItems.Add(mobjCASCProduct.TranshipmentIndicator)
                    lviContainer.SubItems.Add(mobjCASCProduct.IMControlDepartement)
                    lviContainer.SubItems.Add(mobjCASCProduct.EXControlDepartement)
                    lviContainer.SubItems.Add(mobjCASCProduct.TPControlDepartement)
                    lviContainer.SubItems.Add(mobjCASCProduct.IMCDDescription)
                    lviContainer.SubItems.Add(mobjCASCProduct.EXCDDescription)
                    lviContainer.SubItems.Add(mobjCASCProduct.TPCDDescription)
                    lviContainer.SubItems.Add(mobjCASCProduct.EffectiveDate)
                    lviContainer.SubItems.Add(mobjCASCProduct.ExpiryDate)
                    lvList.Items.Add(lviContainer)

                Case ChangedEventArgs.eChange.Update
                    ' Linear scan for the first row whose Tag equals the record's current key. If
                    ' no row has that key, no row changes.
                    For Each lviContainer In lvList.Items
                        If Convert.ToString(lviContainer.Tag) = mobjCASCProduct.InhouseShortCode & mobjCASCProduct.CASCProductCode Then
                            ' Indexes 1 to 21 must stay aligned with the column list in LoadList;
                            ' adding a column means updating LoadList, the Add path and this block
                            ' together.
                            lviContainer.SubItems(1).Text = mobjCASCProduct.CASCProductCode
                            lviContainer.SubItems(2).Text = mobjCASCProduct.CASCProductQuantity
                            lviContainer.SubItems(3).Text = mobjCASCProduct.CASCProductUOM
                            lviContainer.SubItems(4).Text = mobjCASCProduct.InhouseShortCode
                            lviContainer.SubItems(5).Text = mobjCASCProduct.Description1
                            lviContainer.SubItems(6).Text = mobjCASCProduct.ReleaseNumber
                            lviContainer.SubItems(7).Text = mobjCASCProduct.ReleaseDate
                            lviContainer.SubItems(8).Text = mobjCASCProduct.PreviousReleaseNumber
                            lviContainer.SubItems(9).Text = mobjCASCProduct.PreviousReleaseDate
                            lviContainer.SubItems(10).Text = mobjCASCProduct.ReferenceID
                            lviContainer.SubItems(11).Text = mobjCASCProduct.ImportIndicator
                            lviContainer.SubItems(12).Text = mobjCASCProduct.ExportIndicator
                            lviContainer.SubItems(13).Text = mobjCASCProduct.TranshipmentIndicator
                            lviContainer.SubItems(14).Text = mobjCASCProduct.IMControlDepartement
                            lviContainer.SubItems(15).Text = mobjCASCProduct.EXControlDepartement
                            lviContainer.SubItems(16).Text = mobjCASCProduct.TPControlDepartement
                            lviContainer.SubItems(17).Text = mobjCASCProduct.IMCDDescription
                            lviContainer.SubItems(18).Text = mobjCASCProduct.EXCDDescription
                            lviContainer.SubItems(19).Text = mobjCASCProduct.TPCDDescription
                            lviContainer.SubItems(20).Text = mobjCASCProduct.EffectiveDate
                            lviContainer.SubItems(21).Text = mobjCASCProduct.ExpiryDate
                            ' Only one row per key is rewritten, so the scan stops at the first
                            ' match.
                            Exit For
                        End If
                    Next
            End Select
            ' The count is read from the manager, so a new record shows up in the total right
            ' after its row is added.
            PaneCaption2.Caption = "CASC Product Code |                                                                                                   Total Record Found : " & mobjCASCProductMgr.Count
        Catch ex As Exception
            ' Any failure in the add or update path is shown and logged here, and this flag is set.
            mbolItemExisted = True
            MessageBox.Show("TradEConnect Error: " & ex.Message & ". Error has been logged", " CASC Product Code Panel")
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CLordExceptionEvent.LogNoPrompt(ex)
            End If
            ErrorDatabase.LogException(ex)
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Dropping the reference also removes the Closed subscription on the finished dialog.
    ''' </summary>
    Private Sub mfrmCASCProduct_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles mfrmCASCProduct.Closed
        mfrmCASCProduct = Nothing
    End Sub

    ''' <summary>
    ''' Forwards the current record's ObjectChanged event to ObjectHasChange, the single place where
    ''' the list is updated.
    ''' </summary>
    Private Sub mobjCASCProduct_ObjectChanged(ByVal sender As Object, ByVal e As ChangedEventArgs) Handles mobjCASCProduct.ObjectChanged
        ObjectHasChange(sender, e)
    End Sub

#Region "Add and Edit"
    ''' <summary>Opens the edit form on a new record; its Save reaches ObjectHasChange through ObjectChanged.</summary>
    Protected Overrides Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Assigning the WithEvents field first hooks the new record's ObjectChanged before the
        ' dialog can raise it.
        mobjCASCProduct = New TradEConnectUC.CASCProductLinkHS
        mfrmCASCProduct = New frmCASCProductCode(mobjCASCProduct)
        mfrmCASCProduct.ShowDialog()
    End Sub

    ''' <summary>Opens the edit form on the selected record; its Update reaches ObjectHasChange through ObjectChanged.</summary>
    Protected Overrides Sub EditButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Nothing happens without a selection; with several selected, only the first is edited.
        If lvList.SelectedItems.Count = 0 Then Exit Sub
        ' Looks up the record by the row's composite Tag and rebinds the WithEvents field, so
        ' updates made in the dialog come back through ObjectChanged.
        mobjCASCProduct = mobjCASCProductMgr.Item(lvList.SelectedItems(0).Tag)
        mfrmCASCProduct = New frmCASCProductCode(mobjCASCProduct)
        mfrmCASCProduct.ShowDialog()
    End Sub
#End Region
End Class
