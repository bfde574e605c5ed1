''' <summary>
''' Shows the Singapore place records held by a shared manager in a list view, and keeps that list
''' in step with changes made in a modal edit form. LoadTitle sets the captions and calls
''' GetInstanceRefresh on the manager type. LoadList then takes the manager from GetInstance and
''' fills the list, tagging each row with the record's inhouse short code joined to its place code,
''' which is the key for manager lookups. Add, edit and duplicate put the record in a WithEvents
''' field before opening the form, so its ObjectChanged event runs ObjectHasChange and updates the
''' manager and the list. Delete works on the record, its manager entry and its row together, and
''' the second caption's record count is rewritten after each change.
''' </summary>
Public Class pnlSingaporePlace
    Inherits CalnoRix.Windows.Control.Base.PaneRight
#Region "Declaration"
    ''' <summary>
    ''' Holds the record currently open in the edit form. Because the field is WithEvents, assigning
    ''' a new record moves the ObjectChanged handler to it, so only the most recently assigned
    ''' record reports changes to this panel.
    ''' </summary>
    Private WithEvents mobjSingaporePlace As TradEConnectUC.SingaporePlace
    ''' <summary>
    ''' Keyed by InhouseShortCode &amp; PlaceCode, the same string stored in each row's Tag, which
    ''' Item and Remove take. LoadList overwrites this field with GetInstance, so a manager set
    ''' through the property is used only until LoadList runs.
    ''' </summary>
    Private mobjSingaporePlaceMgr As TradEConnectUC.SingaporePlaceMgr
    ''' <summary>
    ''' Cleared in its Closed handler, so it refers to a form only while that form is open.
    ''' </summary>
    Private WithEvents mfrmSingaporePlace As TradEConnectUC.SingaporePlace.frmSingaporePlace
    Private mbolItemExisted As Boolean = False
    ''' <summary>
    ''' This local bar is used until the owner supplies its own through MainProgressBar. LoadList
    ''' drives whichever bar is set at the time.
    ''' </summary>
    Private mobjProgressBar As New ProgressBar
#End Region
#Region "Default Properties"
    ''' <summary>
    ''' Assigning through this setter rewires ObjectChanged to the given record, in the same way the
    ''' add and edit handlers do.
    ''' </summary>
    Public WriteOnly Property SingaporePlace(ByVal mobjSingaporePlace As TradEConnectUC.SingaporePlace) As TradEConnectUC.SingaporePlace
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
    ''' LoadList shows, steps and hides the bar given here.
    ''' </summary>
    Public WriteOnly Property MainProgressBar() As ProgressBar
        Set(ByVal Value As ProgressBar)
            Me.mobjProgressBar = Value
        End Set
    End Property
#End Region
#Region "Event"

    Private Sub AddNewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddNewToolStripMenuItem.Click
        ' The context menu calls the button handlers directly, so the menu and the toolbar take
        ' the same path.
        btnAdd_Click(btnAdd, EventArgs.Empty)
    End Sub

    Private Sub EditToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditToolStripMenuItem.Click
        EditButton_Click(btnEdit, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Acts only on the first selected row, even when several are selected. The record is found
    ''' through the row's Tag and, after a Yes, is deleted first, then removed from the manager,
    ''' then from the list. If Delete throws, the manager and the list therefore keep the row.
    ''' </summary>
    Protected Overrides Sub DeleteButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim objDialogResult As DialogResult
            Dim objSingaporePlace As TradEConnectUC.SingaporePlace

            If Me.lvList.SelectedItems.Count > 0 Then
                objSingaporePlace = Me.mobjSingaporePlaceMgr.Item(Me.lvList.SelectedItems(0).Tag)
                objDialogResult = MessageBox.Show("Do you want to delete the '" & objSingaporePlace.InhouseShortCode & "/" & objSingaporePlace.PlaceCode & "' Place?", "Confirm Delete", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If objDialogResult = Windows.Forms.DialogResult.Yes Then
                    objSingaporePlace.Delete()
                    ' The Tag is read here, before the next line removes the row, because after
                    ' that SelectedItems(0) no longer refers to it.
                    Me.mobjSingaporePlaceMgr.Remove(Me.lvList.SelectedItems(0).Tag)
                    Me.lvList.SelectedItems(0).Remove()
                    Me.PaneCaption2.Caption = "Singapore Place Code |                                                                                                   Total Record Found : " & Me.mobjSingaporePlaceMgr.Count
                End If
            End If
        Catch ex As Exception
            ' The error is shown first. It is then logged locally only when the user is an
            ' administrator, and written to the error database in either case.
            MessageBox.Show("TradEConnect Error: " & ex.Message & ". Error has been logged", "Singapore Place Code Panel")
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then CalnoRix.Utilities.CalnoRixExceptionEvent.LogNoPrompt(ex)
            TradEConnectDC.ErrorDatabase.LogException(ex)
        End Try
    End Sub
    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        DeleteButton_Click(btnDelete, EventArgs.Empty)
    End Sub

    Private Sub btnFilters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFilters.Click

    End Sub

    Private Sub DuplicateToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DuplicateToolStripMenuItem.Click
        btnDuplicate_Click(btnDuplicate, EventArgs.Empty)
    End Sub

    Private Sub lvList_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvList.MouseClick
        If Me.lvList.Items.Count = -1 Then Exit Sub
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' The mouse coordinates are relative to lvList. Adding DisplayRectangle's location
            ' puts the menu at the pointer in the list's own coordinates.
            Dim objPos As System.Drawing.Point = Me.lvList.DisplayRectangle.Location
            objPos.X += e.X
            objPos.Y += e.Y
            Me.ContextMenuStrip1.Show(Me.lvList, objPos)
        End If
    End Sub

    ''' <summary>
    ''' Disables printing and filtering for this panel before any list is loaded.
    ''' </summary>
    Public Sub LoadTitle()
        Me.btnPrint.Enabled = False
        Me.btnFilters.Enabled = False
        Me.PaneCaption1.Caption = "Maintenance - Singapore Place Code"
        Me.PaneCaption2.Caption = "Singapore Place Code"
        TradEConnectUC.SingaporePlaceMgr.GetInstanceRefresh()
    End Sub

    ''' <summary>
    ''' Builds every row into an array first, then adds them all with one AddRange between
    ''' BeginUpdate and EndUpdate, so the list repaints once instead of once per record.
    ''' </summary>
    Public Sub LoadList()
        Try
            mobjProgressBar.Visible = True
            mobjProgressBar.Step = 1
            mobjProgressBar.Value = 0
            Me.lvList.AllowColumnReorder = True
            Me.lvList.Sorting = SortOrder.Ascending
            ' Columns are added only on the first load, so calling LoadList again does not
            ' duplicate the headers. Their order must match the SubItems order used here and the
            ' indices 1 to 13 used in ObjectHasChange.
            If Me.lvList.Columns.Count = 0 Then
                With Me.lvList
                    .Columns.Add("Inhouse/Short Code", 120, HorizontalAlignment.Left)
                    .Columns.Add("Code", 120, HorizontalAlignment.Left)
                    .Columns.Add("Description", 550, HorizontalAlignment.Left)
                    .Columns.Add("Name/Address 1", 250, HorizontalAlignment.Left)
                    .Columns.Add("Name/Address 2", 250, HorizontalAlignment.Left)
                    .Columns.Add("Name/Address 3", 250, HorizontalAlignment.Left)
                    .Columns.Add("Category", 120, HorizontalAlignment.Left)
                    .Columns.Add("ReleaseNumber", 100, HorizontalAlignment.Left)
                    .Columns.Add("ReleaseDate", 100, HorizontalAlignment.Left)
                    .Columns.Add("PreviousReleaseNumber", 100, HorizontalAlignment.Left)
                    .Columns.Add("PreviousReleaseDate", 100, HorizontalAlignment.Left)
                    .Columns.Add("ReferenceID", 150, HorizontalAlignment.Left)
                    .Columns.Add("EffectiveDate", 100, HorizontalAlignment.Left)
                    .Columns.Add("ExpiryDate", 100, HorizontalAlignment.Left)
                End With
            End If
            Me.lvList.Items.Clear()
            ' Replaces any manager given through the SingaporePlaceMgr property with the shared
            ' instance.
            Me.mobjSingaporePlaceMgr = TradEConnectUC.SingaporePlaceMgr.GetInstance

            Dim objDictionayEntry As DictionaryEntry
            Dim i As Integer
            ' With Step set to 1 and Maximum equal to the count, the bar is full after the last
            ' record. For example, 250 records give 250 steps.
            mobjProgressBar.Maximum = Me.mobjSingaporePlaceMgr.Count
            ' The upper bound is Count - 1, so 3 records give slots 0 to 2. With no records the
            ' bound is -1, which gives an empty array, so AddRange adds nothing.
            Dim newListViewItems(Me.mobjSingaporePlaceMgr.Count - 1) As ListViewItem
            i = 0
            Dim objItem As TradEConnectUC.SingaporePlace
            For Each objDictionayEntry In Me.mobjSingaporePlaceMgr
                objItem = DirectCast(objDictionayEntry.Value, TradEConnectUC.SingaporePlace)
                newListViewItems(i) = New ListViewItem(objItem.ToString())
                ' The key joins the two codes with no separator; for example, short code "AB" and
                ' place code "123" give "AB123".
                newListViewItems(i).Tag = objItem.InhouseShortCode & objItem.PlaceCode
                newListViewItems(i).SubItems.Add(objItem.PlaceCode)
                newListViewItems(i).SubItems.Add(objItem.PlaceDescription)
                newListViewItems(i).SubItems.Add(objItem.PlaceNameAddress1)
                newListViewItems(i).SubItems.Add(objItem.PlaceNameAddress2)
                newListViewItems(i).SubItems.Add(objItem.PlaceNameAddress3)
                newListViewItems(i).SubItems.Add(objItem.PlaceCategory)
                newListViewItems(i).SubItems.Add(objItem.ReleaseNumber)
                newListViewItems(i).SubItems.Add(objItem.ReleaseDate)
                newListViewItems(i).SubItems.Add(objItem.PreviousReleaseNumber)
                newListViewItems(i).SubItems.Add(objItem.PreviousReleaseDate)
                newListViewItems(i).SubItems.Add(objItem.ReferenceID)
                newListViewItems(i).SubItems.Add(objItem.EffectiveDate)
                newListViewItems(i).SubItems.Add(objItem.ExpiryDate)
                i += 1
                mobjProgressBar.PerformStep()
            Next

            Me.lvList.BeginUpdate()
            Me.lvList.Items.AddRange(newListViewItems)
            Me.lvList.EndUpdate()
            ' Runs the list's column-click handler as though the first column header had been
            ' clicked, right after the rows are added.
            Dim objColumnClickEventArgs As New ColumnClickEventArgs(0)
            Me.lvList_ColumnClick(Me.lvList, objColumnClickEventArgs)
            mobjProgressBar.Visible = False
            Me.lvList.Focus()

            Me.PaneCaption2.Caption = "Singapore Place Code |                                                                                                   Total Record Found : " & Me.mobjSingaporePlaceMgr.Count
        Catch ex As Exception
            ' Hides the progress bar on failure, so it does not stay visible after the error
            ' message.
            mobjProgressBar.Visible = False
            MessageBox.Show("TradEConnect Error: " & ex.Message & ". Error has been logged", "Singapore Place Code Panel")
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then CalnoRix.Utilities.CalnoRixExceptionEvent.LogNoPrompt(ex)
            TradEConnectDC.ErrorDatabase.LogException(ex)
        End Try
    End Sub
#End Region
#Region "Function"
    ''' <summary>
    ''' Called for ObjectChanged from the watched record. The DirectCast requires the sender to be a
    ''' SingaporePlace; any other sender throws, and the error is caught below. An insert adds the
    ''' record to the manager and appends a row built as in LoadList. An update rewrites the
    ''' matching row, and any other change kind only refreshes the caption.
    ''' </summary>
    Public Sub ObjectHasChange(ByVal sender As Object, ByVal e As TradEConnectUC.ChangedEventArgs)
        Try
            Dim objSingaporePlace As TradEConnectUC.SingaporePlace = DirectCast(sender, TradEConnectUC.SingaporePlace)
            Select Case e.Change
                Case TradEConnectUC.ChangedEventArgs.eChange.DBInsert
                    Me.mobjSingaporePlaceMgr.Add(objSingaporePlace)
                    Dim objListViewItem As ListViewItem = New ListViewItem(objSingaporePlace.ToString)
                    objListViewItem.Tag = objSingaporePlace.InhouseShortCode & objSingaporePlace.PlaceCode
                    objListViewItem.SubItems.Add(objSingaporePlace.PlaceCode)
                    objListViewItem.SubItems.Add(objSingaporePlace.PlaceDescription)
                    objListViewItem.SubItems.Add(objSingaporePlace.PlaceNameAddress1)
                    objListViewItem.SubItems.Add(objSingaporePlace.PlaceNameAddress2)
                    objListViewItem.SubItems.Add(objSingaporePlace.PlaceNameAddress3)
                    objListViewItem.SubItems.Add(objSingaporePlace.PlaceCategory)
                    objListViewItem.SubItems.Add(objSingaporePlace.ReleaseNumber)
                    objListViewItem.SubItems.Add(objSingaporePlace.ReleaseDate)
                    objListViewItem.SubItems.Add(objSingaporePlace.PreviousReleaseNumber)
                    objListViewItem.SubItems.Add(objSingaporePlace.PreviousReleaseDate)
                    objListViewItem.SubItems.Add(objSingaporePlace.ReferenceID)
                    objListViewItem.SubItems.Add(objSingaporePlace.EffectiveDate)
                    objListViewItem.SubItems.Add(objSingaporePlace.ExpiryDate)
                    Me.lvList.Items.Add(objListViewItem)
                Case TradEConnectUC.ChangedEventArgs.eChange.DBUpdate
                    Dim objListViewItem As ListViewItem
                    ' Walks the rows in order and rewrites only the first one whose Tag equals the
                    ' key formed from the record's current codes.
                    For Each objListViewItem In Me.lvList.Items
                        If Convert.ToString(objListViewItem.Tag) = objSingaporePlace.InhouseShortCode & objSingaporePlace.PlaceCode Then
                            ' The indices follow the column order: 1 is PlaceCode and 13 is
                            ' ExpiryDate. The row's first column, which holds the ToString text,
                            ' is not rewritten here.
                            objListViewItem.SubItems.Item(1).Text = objSingaporePlace.PlaceCode
                            objListViewItem.SubItems.Item(2).Text = objSingaporePlace.PlaceDescription
                            objListViewItem.SubItems.Item(3).Text = objSingaporePlace.PlaceNameAddress1
                            objListViewItem.SubItems.Item(4).Text = objSingaporePlace.PlaceNameAddress2
                            objListViewItem.SubItems.Item(5).Text = objSingaporePlace.PlaceNameAddress3
                            objListViewItem.SubItems.Item(6).Text = objSingaporePlace.PlaceCategory
                            objListViewItem.SubItems.Item(7).Text = objSingaporePlace.ReleaseNumber
                            objListViewItem.SubItems.Item(8).Text = objSingaporePlace.ReleaseDate
                            objListViewItem.SubItems.Item(9).Text = objSingaporePlace.PreviousReleaseNumber
                            objListViewItem.SubItems.Item(10).Text = objSingaporePlace.PreviousReleaseDate
                            objListViewItem.SubItems.Item(11).Text = objSingaporePlace.ReferenceID
                            objListViewItem.SubItems.Item(12).Text = objSingaporePlace.EffectiveDate
                            objListViewItem.SubItems.Item(13).Text = objSingaporePlace.ExpiryDate
                            Exit For
                        End If
                    Next
            End Select
            ' The count comes from the manager, so it goes up after an insert and stays the same
            ' after an update.
            Me.PaneCaption2.Caption = "Singapore Place Code |                                                                                                   Total Record Found : " & Me.mobjSingaporePlaceMgr.Count
        Catch ex As Exception
            ' Any failure here is shown and logged, and sets mbolItemExisted.
            mbolItemExisted = True
            MessageBox.Show("TradEConnect Error: " & ex.Message & ". Error has been logged", "Singapore Place Code Panel")
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then CalnoRix.Utilities.CalnoRixExceptionEvent.LogNoPrompt(ex)
            TradEConnectDC.ErrorDatabase.LogException(ex)
        End Try
    End Sub
#End Region

    Private Sub mfrmSingaporePlace_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles mfrmSingaporePlace.Closed
        ' Clearing the WithEvents field also detaches this Closed handler from the closed form.
        Me.mfrmSingaporePlace = Nothing
    End Sub

    Private Sub mobjSingaporePlace_ObjectChanged(ByVal sender As Object, ByVal e As TradEConnectUC.ChangedEventArgs) Handles mobjSingaporePlace.ObjectChanged
        ObjectHasChange(sender, e)
    End Sub
#Region "Add and Edit"
    ''' <summary>Opens the edit form on a new record; its Save reaches ObjectHasChange through ObjectChanged.</summary>
    Protected Overrides Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        ' The new record is placed in the WithEvents field before the form opens, so its
        ' ObjectChanged handler is already attached when the form raises the change. ShowDialog
        ' blocks until the form closes.
        mobjSingaporePlace = New TradEConnectUC.SingaporePlace
        mfrmSingaporePlace = New TradEConnectUC.SingaporePlace.frmSingaporePlace(mobjSingaporePlace)
        mfrmSingaporePlace.ShowDialog()
    End Sub

    ''' <summary>Opens the edit form on the selected record; its Update reaches ObjectHasChange through ObjectChanged.</summary>
    Protected Overrides Sub EditButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Does nothing when no row is selected.
        If lvList.SelectedItems.Count = 0 Then Exit Sub
        ' The record is found by the selected row's Tag, the same key used by delete.
        mobjSingaporePlace = mobjSingaporePlaceMgr.Item(lvList.SelectedItems(0).Tag)
        mfrmSingaporePlace = New TradEConnectUC.SingaporePlace.frmSingaporePlace(mobjSingaporePlace)
        mfrmSingaporePlace.ShowDialog()
    End Sub

    ''' <summary>Opens the edit form on a new record filled from the selected one; saved, it is a new row.</summary>
    Protected Overrides Sub btnDuplicate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDuplicate.Click
        If lvList.SelectedItems.Count = 0 Then Exit Sub
        ' The copy, not the selected record, becomes the watched record, so the form's changes
        ' arrive at ObjectHasChange from the copy.
        mobjSingaporePlace = mobjSingaporePlaceMgr.Item(lvList.SelectedItems(0).Tag).Duplicate()
        mfrmSingaporePlace = New TradEConnectUC.SingaporePlace.frmSingaporePlace(mobjSingaporePlace)
        mfrmSingaporePlace.ShowDialog()
    End Sub
#End Region
End Class
