' Shows international port records in a list view pane and lets the user add, edit and delete
' them. LoadTitle sets the captions and calls the manager's GetInstanceRefresh. LoadList then
' takes the shared manager from GetInstance and fills one row per record, putting each record's
' PortCode in the row's Tag. Add and Edit open frmInternationalPort modally on an object held in a
' WithEvents field, and that object's ObjectChanged event feeds ObjectHasChange, which updates the
' manager and the list in place. Delete and Edit look records up in the manager by the selected
' row's Tag, and the delete, load and change paths report errors and log them to the error
' database.
Imports CalnoRix
Imports TradEConnectUC
Imports System.Windows.Forms
Imports CalnoRix.Utilities
Imports TradEConnectDC
Imports TradEConnectUC.InternationalPort
Public Class pnlInternationalPort
    Inherits CalnoRix.Windows.Control.Base.PaneRight

    Public Sub New()
        InitializeComponent()
        AddHandler btnAdd.Click, AddressOf btnAdd_Click
    End Sub

#Region " InternationalPort Events Handles "

    ''' <summary>
    ''' Declared WithEvents, so each assignment (in Add, Edit or the default property) moves the
    ''' ObjectChanged hookup to the new object. Only the object last assigned reports changes to
    ''' this pane.
    ''' </summary>
    Private WithEvents mobjInternationalPort As TradEConnectUC.InternationalPort
    ''' <summary>
    ''' Manager used for lookups by PortCode, set by LoadList or by the InternationalPortMgr
    ''' property. Delete, Edit and ObjectHasChange all read it, so it must be set before they run or
    ''' they fail with a null reference.
    ''' </summary>
    Dim mobjInternationalPortMgr As InternationalPortMgr
    ''' <summary>
    ''' Placeholder bar that MainProgressBar replaces. LoadList shows it, steps it once per record
    ''' and hides it again whether the load succeeds or fails.
    ''' </summary>
    Dim mobjProgressBar As New ProgressBar
    ''' <summary>
    ''' Held WithEvents so that its Closed event can clear this field.
    ''' </summary>
    Dim WithEvents mfrmInternationalPort As InternationalPort.frmInternationalPort
    ''' <summary>
    ''' Set to True only in the ObjectHasChange catch block.
    ''' </summary>
    Dim mbolItemExisted As Boolean = False

    ''' <summary>
    ''' Default property whose index argument is not read. The value goes to the WithEvents field,
    ''' so ObjectChanged from that object reaches ObjectHasChange.
    ''' </summary>
    Default Public WriteOnly Property InternationalPort(ByVal mobjInternationalPort As TradEConnectUC.InternationalPort) As TradEConnectUC.InternationalPort
        Set(ByVal value As TradEConnectUC.InternationalPort)
            Me.mobjInternationalPort = value
        End Set
    End Property

    ''' <summary>
    ''' The argument is not read. The value replaces the current manager, but the next LoadList
    ''' overwrites it with GetInstance.
    ''' </summary>
    Public WriteOnly Property InternationalPortMgr(ByVal mobjInternationalPortMgr As InternationalPortMgr) As InternationalPortMgr
        Set(ByVal Value As InternationalPortMgr)
            Me.mobjInternationalPortMgr = Value
        End Set
    End Property

    Public WriteOnly Property MainProgressBar() As ProgressBar
        Set(ByVal Value As ProgressBar)
            mobjProgressBar = Value
        End Set
    End Property

#End Region

#Region " Other Properties "

    Dim mbolInternationalPortState As Boolean
    Public Property InternationalPortState() As Boolean
        Get
            Return Me.mbolInternationalPortState
        End Get
        Set(ByVal Value As Boolean)
            Me.mbolInternationalPortState = Value
        End Set
    End Property

#End Region

#Region " Context Menu Handles "

    ''' <summary>
    ''' The menu entries reuse the button handlers, passing the matching button as sender and empty
    ''' event args.
    ''' </summary>
    Private Sub AddNewToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddNewToolStripMenuItem.Click
        btnAdd_Click(btnAdd, System.EventArgs.Empty)
    End Sub
    Private Sub EditToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditToolStripMenuItem.Click
        EditButton_Click(btnEdit, System.EventArgs.Empty)
    End Sub
    ''' <summary>
    ''' Deletes the first selected record after a Yes/No prompt, then removes it from the manager
    ''' and the list and refreshes the count. With no selection, nothing happens.
    ''' </summary>
    Protected Overrides Sub DeleteButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If lvList.SelectedItems.Count > 0 Then
                Dim mobjInternationalPort As TradEConnectUC.InternationalPort
                ' The row's Tag holds the PortCode written by LoadList or ObjectHasChange, so it
                ' serves as the manager key.
                mobjInternationalPort = mobjInternationalPortMgr.Item(lvList.SelectedItems(0).Tag)
                Dim objYesNoItemResult As DialogResult = MessageBox.Show("Do you want to delete the " & mobjInternationalPort.PortCode & " InternationalPort?", "Confirm Delete", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If objYesNoItemResult = DialogResult.Yes Then
                    ' The record is deleted first and only then dropped from the manager and the
                    ' list. If Delete throws, the manager and the list stay unchanged and the
                    ' catch reports the error.
                    mobjInternationalPort.Delete()
                    mobjInternationalPortMgr.Remove(mobjInternationalPort.PortCode)
                    lvList.SelectedItems(0).Remove()
                    ' Count is read after Remove, so with 10 records the caption then shows 9.
                    ' Space(99) pads the label away from the count.
                    PaneCaption2.Caption = "International Port Code |" & Space(99) & "Total Record Found : " & mobjInternationalPortMgr.Count
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("TradEConnect Error: " & ex.Message & ". Error has been logged", "International Port Code Panel")
            ' Prompt-free logging through CalnoRixExceptionEvent happens only for administrators,
            ' while the error database log below runs for every user.
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                Utilities.CalnoRixExceptionEvent.LogNoPrompt(ex)
            End If
            TradEConnectDC.ErrorDatabase.LogException(ex)
        End Try
    End Sub

    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        DeleteButton_Click(btnDelete, System.EventArgs.Empty)
    End Sub
    Private Sub btnFilters_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFilters.Click

    End Sub

    Private Sub lvList_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvList.MouseClick
        If lvList.Items.Count = -1 Then
            Return
        End If

        Dim mobjPoint As Point
        ' Only a right click opens the context menu; other buttons do nothing here.
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            ' The menu position is the click point offset by the list's display rectangle origin.
            ' With origin (0,0), a click at (30,40) opens the menu at (30,40).
            mobjPoint = lvList.DisplayRectangle.Location
            mobjPoint.X += e.X
            mobjPoint.Y += e.Y
            ContextMenuStrip1.Show(lvList, mobjPoint)
        End If

    End Sub

#End Region

#Region " Load Function "

    ''' <summary>
    ''' Sets the pane's fixed state: Duplicate, Print and Filters are disabled and both captions get
    ''' their base text. GetInstanceRefresh is called on the manager type, while LoadList later
    ''' reads the manager through GetInstance.
    ''' </summary>
    Public Sub LoadTitle()
        btnDuplicate.Enabled = False
        btnPrint.Enabled = False
        btnFilters.Enabled = False
        PaneCaption1.Caption = "Maintenance - International Port Code"
        PaneCaption2.Caption = "International Port Code"
        TradEConnectUC.InternationalPortMgr.GetInstanceRefresh()
    End Sub

    Public Sub LoadList()
        Dim de As System.Collections.DictionaryEntry
        Dim mobjInternationalPort As TradEConnectUC.InternationalPort
        Dim objListViewItems() As ListViewItem
        Dim intCounter As Integer
        Dim objEnumerator As System.Collections.IDictionaryEnumerator
        Try

            ' The bar runs from 0 to the record count in steps of one, with one PerformStep per
            ' record.
            mobjProgressBar.Visible = True
            mobjProgressBar.Step = 1
            mobjProgressBar.Value = 0

            lvList.AllowColumnReorder = True
            ' Ascending sorting orders rows by the item text, which is the first column.
            lvList.Sorting = SortOrder.Ascending
            ' Columns are created only on the first call, so reloading does not duplicate them.
            ' Their order must match the sub-item indexes 1 to 12 used here and in
            ' ObjectHasChange.
            If lvList.Columns.Count = 0 Then
                With lvList
                    .Columns.Add("Port Code", 80, HorizontalAlignment.Left)
                    .Columns.Add("Port Name", 250, HorizontalAlignment.Left)
                    .Columns.Add("PO Import Indicator", 120, HorizontalAlignment.Left)
                    .Columns.Add("PO Export Indicator", 120, HorizontalAlignment.Left)
                    .Columns.Add("PO Both Indicator", 120, HorizontalAlignment.Left)
                    .Columns.Add("PO Description", 500, HorizontalAlignment.Left)
                    .Columns.Add("ReleaseNumber", 100, HorizontalAlignment.Left)
                    .Columns.Add("ReleaseDate", 100, HorizontalAlignment.Left)
                    .Columns.Add("PreviousReleaseNumber", 100, HorizontalAlignment.Left)
                    .Columns.Add("PreviousReleaseDate", 100, HorizontalAlignment.Left)
                    .Columns.Add("ReferenceID", 150, HorizontalAlignment.Left)
                    .Columns.Add("EffectiveDate", 100, HorizontalAlignment.Left)
                    .Columns.Add("ExpiryDate", 100, HorizontalAlignment.Left)
                End With
            End If

            lvList.Items.Clear()

            mobjInternationalPortMgr = TradEConnectUC.InternationalPortMgr.GetInstance
            mobjProgressBar.Maximum = mobjInternationalPortMgr.Count
            ' The array is sized to exactly Count. With zero records, ReDim to -1 gives an empty
            ' array and AddRange adds nothing.
            ReDim objListViewItems(mobjInternationalPortMgr.Count - 1)
            intCounter = 0
            objEnumerator = mobjInternationalPortMgr.GetEnumerator()
            While objEnumerator.MoveNext
                ' Only each entry's Value is used, cast to InternationalPort; the dictionary key
                ' is never read.
                de = objEnumerator.Current
                mobjInternationalPort = CType(de.Value, TradEConnectUC.InternationalPort)

                ' The first column's text is the record's ToString, while the Tag stores PortCode
                ' for lookups. Each Insert at index n follows sub-item 0, so the cells land in
                ' column order.
                objListViewItems(intCounter) = New ListViewItem(mobjInternationalPort.ToString)
                objListViewItems(intCounter).Tag = mobjInternationalPort.PortCode
                objListViewItems(intCounter).SubItems.Insert(1, New ListViewItem.ListViewSubItem(Nothing, mobjInternationalPort.PortName))
                objListViewItems(intCounter).SubItems.Insert(2, New ListViewItem.ListViewSubItem(Nothing, mobjInternationalPort.POImportIndicator))
                objListViewItems(intCounter).SubItems.Insert(3, New ListViewItem.ListViewSubItem(Nothing, mobjInternationalPort.POExportIndicator))
                objListViewItems(intCounter).SubItems.Insert(4, New ListViewItem.ListViewSubItem(Nothing, mobjInternationalPort.POBothIndicator))
                objListViewItems(intCounter).SubItems.Insert(5, New ListViewItem.ListViewSubItem(Nothing, mobjInternationalPort.PODescription))
                objListViewItems(intCounter).SubItems.Insert(6, New ListViewItem.ListViewSubItem(Nothing, mobjInternationalPort.ReleaseNumber))
                objListViewItems(intCounter).SubItems.Insert(7, New ListViewItem.ListViewSubItem(Nothing, mobjInternationalPort.ReleaseDate))
                objListViewItems(intCounter).SubItems.Insert(8, New ListViewItem.ListViewSubItem(Nothing, mobjInternationalPort.PreviousReleaseNumber))
                objListViewItems(intCounter).SubItems.Insert(9, New ListViewItem.ListViewSubItem(Nothing, mobjInternationalPort.PreviousReleaseDate))
                objListViewItems(intCounter).SubItems.Insert(10, New ListViewItem.ListViewSubItem(Nothing, mobjInternationalPort.ReferenceID))
                objListViewItems(intCounter).SubItems.Insert(11, New ListViewItem.ListViewSubItem(Nothing, mobjInternationalPort.EffectiveDate))
                objListViewItems(intCounter).SubItems.Insert(12, New ListViewItem.ListViewSubItem(Nothing, mobjInternationalPort.ExpiryDate))

                intCounter += 1
                mobjProgressBar.PerformStep()
            End While

            ' All rows are added in one AddRange between BeginUpdate and EndUpdate, so the list
            ' redraws once rather than once per row.
            lvList.BeginUpdate()
            lvList.Items.AddRange(objListViewItems)
            lvList.EndUpdate()

            mobjProgressBar.Visible = False
            lvList.Focus()
            PaneCaption2.Caption = "International Port Code |" & Space(99) & "Total Record Found : " & mobjInternationalPortMgr.Count()

        Catch ex As Exception
            MessageBox.Show("TradEConnect Error: " & ex.Message & ". Error has been logged", "International Port Code Panel")
            ' The bar is hidden here too, so a failed load does not leave it showing. If the
            ' failure is inside the loop, none of the rows built so far are added.
            mobjProgressBar.Visible = False
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                Utilities.CalnoRixExceptionEvent.LogNoPrompt(ex)
            End If
            TradEConnectDC.ErrorDatabase.LogException(ex)
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Applies a change raised by the edited object. Add registers it in the manager and appends a
    ''' row; Modify rewrites cells 1 to 12 of the row whose Tag matches PortCode. Any other change
    ''' kind only refreshes the caption.
    ''' </summary>
    Public Sub ObjectHasChange(ByVal sender As Object, ByVal e As ChangedEventArgs)

        Try

            Dim mobjItem As ListViewItem
            Dim mobjInternationalPort As TradEConnectUC.InternationalPort = CType(sender, TradEConnectUC.InternationalPort)
            Select Case e.Change
                Case ChangedEventArgs.eChange.Add
                    mobjInternationalPortMgr.Add(mobjInternationalPort)

                    mobjItem = New ListViewItem(mobjInternationalPort.ToString)
                    mobjItem.Tag = mobjInternationalPort.PortCode
                    ' SubItems.Add appends after the text sub-item, giving the same cell order as
                    ' the Insert calls in LoadList.
                    mobjItem.SubItems.Add(mobjInternationalPort.PortName)
                    mobjItem.SubItems.Add(mobjInternationalPort.POImportIndicator)
                    mobjItem.SubItems.Add(mobjInternationalPort.POExportIndicator)
                    mobjItem.SubItems.Add(mobjInternationalPort.POBothIndicator)
                    mobjItem.SubItems.Add(mobjInternationalPort.PODescription)
                    mobjItem.SubItems.Add(mobjInternationalPort.ReleaseNumber)
                    mobjItem.SubItems.Add(mobjInternationalPort.ReleaseDate)
                    mobjItem.SubItems.Add(mobjInternationalPort.PreviousReleaseNumber)
                    mobjItem.SubItems.Add(mobjInternationalPort.PreviousReleaseDate)
                    mobjItem.SubItems.Add(mobjInternationalPort.ReferenceID)
                    mobjItem.SubItems.Add(mobjInternationalPort.EffectiveDate)
                    mobjItem.SubItems.Add(mobjInternationalPort.ExpiryDate)

                    ' Because LoadList set ascending sorting, the new row is placed by its text
                    ' rather than at the end.
                    lvList.Items.Add(mobjItem)

                Case ChangedEventArgs.eChange.Modify
                    ' A linear search compares the Tag as a string. The first match is updated and
                    ' the loop exits; if no row matches, nothing changes.
                    For Each mobjItem In lvList.Items
                        If Convert.ToString(mobjItem.Tag) = mobjInternationalPort.PortCode Then
                            mobjItem.SubItems(1).Text = mobjInternationalPort.PortName
                            ' The indicators pass through Convert.ToBoolean here, so these cells
                            ' show the Boolean's text, True or False.
                            mobjItem.SubItems(2).Text = Convert.ToBoolean(mobjInternationalPort.POImportIndicator)
                            mobjItem.SubItems(3).Text = Convert.ToBoolean(mobjInternationalPort.POExportIndicator)
                            mobjItem.SubItems(4).Text = Convert.ToBoolean(mobjInternationalPort.POBothIndicator)
                            mobjItem.SubItems(5).Text = mobjInternationalPort.PODescription
                            mobjItem.SubItems(6).Text = mobjInternationalPort.ReleaseNumber
                            mobjItem.SubItems(7).Text = mobjInternationalPort.ReleaseDate
                            mobjItem.SubItems(8).Text = mobjInternationalPort.PreviousReleaseNumber
                            mobjItem.SubItems(9).Text = mobjInternationalPort.PreviousReleaseDate
                            mobjItem.SubItems(10).Text = mobjInternationalPort.ReferenceID
                            mobjItem.SubItems(11).Text = mobjInternationalPort.EffectiveDate
                            mobjItem.SubItems(12).Text = mobjInternationalPort.ExpiryDate
                            Exit For
                        End If
                    Next
            End Select
            PaneCaption2.Caption = "International Port Code |" & Space(99) & "Total Record Found : " & mobjInternationalPortMgr.Count()
        Catch ex As Exception
            ' Any exception in the add or modify path sets mbolItemExisted, is reported and logged,
            ' and the caption count is refreshed. Rows or manager entries changed before the failure stay changed.
            mbolItemExisted = True
            MessageBox.Show("TradEConnect Error: " & ex.Message & ". Error has been logged", "International Port Code Panel")
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                Utilities.CalnoRixExceptionEvent.LogNoPrompt(ex)
            End If
            TradEConnectDC.ErrorDatabase.LogException(ex)
            If mobjInternationalPortMgr IsNot Nothing Then
                PaneCaption2.Caption = "International Port Code |" & Space(99) & "Total Record Found : " & mobjInternationalPortMgr.Count()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Drops the form reference once it closes; Add and Edit create a new form each time.
    ''' </summary>
    Private Sub mfrmInternationalPort_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles mfrmInternationalPort.Closed
        mfrmInternationalPort = Nothing
    End Sub

    ''' <summary>
    ''' Fires for the object currently in the WithEvents field and passes it as sender, which
    ''' ObjectHasChange casts back to InternationalPort.
    ''' </summary>
    Private Sub mobjInternationalPort_ObjectChanged(ByVal sender As Object, ByVal e As TradEConnectUC.ChangedEventArgs) Handles mobjInternationalPort.ObjectChanged
        ObjectHasChange(sender, e)
    End Sub

#End Region

#Region "Add and Edit"
    ''' <summary>Opens the edit form on a new record; its Save reaches ObjectHasChange through ObjectChanged.</summary>
    Protected Overrides Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' A fresh object goes into the WithEvents field before the form opens, so its
        ' ObjectChanged is already hooked when the form saves.
        mobjInternationalPort = New TradEConnectUC.InternationalPort
        mfrmInternationalPort = New frmInternationalPort(mobjInternationalPort)
        mfrmInternationalPort.ShowDialog()
    End Sub

    ''' <summary>Opens the edit form on the selected record; its Update reaches ObjectHasChange through ObjectChanged.</summary>
    Protected Overrides Sub EditButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Nothing opens without a selection. The selected row's Tag is the PortCode key into the
        ' manager, and this path has no error handling of its own.
        If lvList.SelectedItems.Count = 0 Then Exit Sub
        mobjInternationalPort = mobjInternationalPortMgr.Item(lvList.SelectedItems(0).Tag)
        mfrmInternationalPort = New frmInternationalPort(mobjInternationalPort)
        mfrmInternationalPort.ShowDialog()
    End Sub
#End Region
End Class
