''' <summary>
''' Shows textile category records in a ListView and lets the user add, edit and delete them through
''' buttons and a right-click menu. LoadList fills the list from the shared TextileCategoryMgr and
''' gives each row a Tag key of CategoryCode followed by Country. Delete and Edit use that key to
''' look records up in mobjTextileCategoryMgr, so they rely on LoadList or the TextileCategoryMgr
''' setter having assigned it first. Add and Edit open a modal form on the record held in
''' mobjTextileCategory. Because that field is declared WithEvents, the record's ObjectChanged event
''' reaches ObjectHasChange, which adds a row or refreshes the matching one and updates the record
''' count in the caption.
''' </summary>
Public Class pnlTextileCategory

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        AddHandler btnAdd.Click, AddressOf btnAdd_Click
    End Sub

    ''' <summary>
    ''' Declared WithEvents, so each assignment in btnAdd_Click, EditButton_Click or the default
    ''' property moves the ObjectChanged subscription to the newly assigned record.
    ''' </summary>
    Private WithEvents mobjTextileCategory As TradEConnectUC.TextileCategory
    ''' <summary>
    ''' Collection keyed by CategoryCode &amp; Country, the same string stored in each row's Tag;
    ''' LoadList replaces it with TextileCategoryMgr.GetInstance().
    ''' </summary>
    Private mobjTextileCategoryMgr As TradEConnectUC.TextileCategoryMgr
    Private WithEvents mfrmTextileCategory As TradEConnectUC.TextileCategory.frmTextileCategory
    ''' <summary>
    ''' Set to True only when ObjectHasChange catches an exception.
    ''' </summary>
    Private mbolItemExisted As Boolean = False
    ''' <summary>
    ''' LoadList drives this private bar until MainProgressBar supplies another one.
    ''' </summary>
    Private mobjProgressBar As New ProgressBar

    ''' <summary>
    ''' The index parameter is not read; only Value is stored, and the next LoadList overwrites it.
    ''' </summary>
    Public WriteOnly Property TextileCategoryMgr(ByVal mobjTextileCategoryMgr As TradEConnectUC.TextileCategoryMgr) As TradEConnectUC.TextileCategoryMgr
        Set(ByVal Value As TradEConnectUC.TextileCategoryMgr)

            Me.mobjTextileCategoryMgr = Value
        End Set
    End Property

    ''' <summary>
    ''' The index parameter is not read; assigning Value also rebinds the WithEvents handler to the
    ''' new record.
    ''' </summary>
    Default Public Shadows WriteOnly Property TextileCategory(ByVal mobjTextileCategory As TradEConnectUC.TextileCategory) As TradEConnectUC.TextileCategory
        Set(ByVal Value As TradEConnectUC.TextileCategory)
            Me.mobjTextileCategory = Value
        End Set
    End Property
    Public WriteOnly Property MainProgressBar() As ProgressBar
        Set(ByVal Value As ProgressBar)
            Me.mobjProgressBar = Value
        End Set
    End Property

#Region "Form Event"
    Private Sub AddNewToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
            AddNewToolStripMenuItem.Click
        ' The menu items reuse the button handlers and pass the button as sender, so both paths
        ' behave the same.
        btnAdd_Click(btnAdd, EventArgs.Empty)
    End Sub

    Private Sub EditToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        EditToolStripMenuItem.Click
        EditButton_Click(btnEdit, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Uses the first selected row only, and works as a no-op when nothing is selected.
    ''' </summary>
    Protected Overrides Sub DeleteButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try

            If lvList.SelectedItems.Count > 0 Then
                Dim dialogresult As Windows.Forms.DialogResult
                ' The row's Tag holds the collection key, for example code "61" with country "US"
                ' gives "61US".
                Dim objTextileCategory As TradEConnectUC.TextileCategory = mobjTextileCategoryMgr.Item(lvList.SelectedItems(0).Tag)
                dialogresult = MessageBox.Show("Do you want to delete the '" & objTextileCategory.CategoryCode & "' Category Code?", "Confirm Delete", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

                If dialogresult = Windows.Forms.DialogResult.Yes Then
                    ' Delete runs before the collection and the row are touched, so if it throws,
                    ' both stay unchanged and the catch reports the error.
                    objTextileCategory.Delete()
                    ' The key is rebuilt from the record's fields in the same way LoadList and
                    ' ObjectHasChange build the Tag.
                    mobjTextileCategoryMgr.Remove(objTextileCategory.CategoryCode & objTextileCategory.Country)
                    lvList.SelectedItems(0).Remove()
                End If
            End If
        Catch ex As Exception
            ' Every handler in this panel uses the same pattern: show the message, write a local
            ' log only for administrators, and always write to the error database.
            MessageBox.Show("TradEConnect Error: " & ex.Message & ". Error has been logged", "Textile Category Code Panel")
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CLord.Utilities.CLordExceptionEvent.LogNoPrompt(ex)
            End If
            TradEConnectDC.ErrorDatabase.LogException(ex)
        End Try
    End Sub

    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        DeleteToolStripMenuItem.Click
        DeleteButton_Click(btnDelete, EventArgs.Empty)
    End Sub

    Private Sub btnFilters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFilters.Click
    End Sub

    Private Sub lvList_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _
        lvList.MouseClick
        If lvList.Items.Count = -1 Then Exit Sub

        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            ' Click coordinates are relative to lvList; the display rectangle's origin is added so
            ' the menu opens at the clicked point within the list.
            Dim mousePos As Point = _
                New Point(lvList.DisplayRectangle.Location.X + e.X, lvList.DisplayRectangle.Location.Y + e.Y)

            ContextMenuStrip1.Show(lvList, mousePos)
        End If
    End Sub
#End Region

#Region "NonFrom Event"
    Public Sub LoadTitle()
        ' Duplicate, Print and Filters have no working handlers here, so they are disabled.
        Me.btnDuplicate.Enabled = False
        Me.btnPrint.Enabled = False
        Me.btnFilters.Enabled = False
        Me.PaneCaption1.Caption = "Maintenance - Textile Category Code"
        Me.PaneCaption2.Caption = "Textile Category Code"

        ' Calls GetInstanceRefresh on the manager type; LoadList then takes the instance through
        ' GetInstance.
        TradEConnectUC.TextileCategoryMgr.GetInstanceRefresh()
    End Sub

    Public Sub LoadList()

        Try
            ' The bar counts one step per record, from 0 up to the collection's Count.
            mobjProgressBar.Visible = True
            mobjProgressBar.Step = 1
            mobjProgressBar.Value = 0

            lvList.AllowColumnReorder = True
            lvList.Sorting = SortOrder.Ascending

            ' Columns are added only on the first load, so calling LoadList again does not
            ' duplicate them; the order here must match the subitem indexes used below and in
            ' ObjectHasChange.
            If lvList.Columns.Count = 0 Then
                With lvList
                    .Columns.Add("Tag", 80, HorizontalAlignment.Left)
                    .Columns.Add("Category Code", 100, HorizontalAlignment.Left)
                    .Columns.Add("Country", 100, HorizontalAlignment.Left)
                    .Columns.Add("UOM", 80, HorizontalAlignment.Left)
                    .Columns.Add("Quota", 80, HorizontalAlignment.Left)
                    .Columns.Add("Description 1", 130, HorizontalAlignment.Left)
                    .Columns.Add("Description 2", 130, HorizontalAlignment.Left)
                    .Columns.Add("Description 3", 130, HorizontalAlignment.Left)
                    .Columns.Add("Description 4", 130, HorizontalAlignment.Left)
                    .Columns.Add("Description 5", 130, HorizontalAlignment.Left)
                    .Columns.Add("Description 6", 130, HorizontalAlignment.Left)
                    .Columns.Add("Description 7", 130, HorizontalAlignment.Left)
                    .Columns.Add("Description 8", 130, HorizontalAlignment.Left)
                    .Columns.Add("Description 9", 130, HorizontalAlignment.Left)
                    .Columns.Add("Description 10", 130, HorizontalAlignment.Left)
                    .Columns.Add("Description 11", 130, HorizontalAlignment.Left)
                    .Columns.Add("Description 12", 130, HorizontalAlignment.Left)
                    .Columns.Add("Description 13", 130, HorizontalAlignment.Left)
                End With
            End If

            ' The list is cleared before each refill, so repeated loads replace the rows rather
            ' than adding to them.
            lvList.Items.Clear()
            Me.mobjTextileCategoryMgr = TradEConnectUC.TextileCategoryMgr.GetInstance()
            mobjProgressBar.Maximum = Me.mobjTextileCategoryMgr.Count

            ' With Count = 0 the upper bound is -1, which gives an empty array and makes AddRange
            ' add nothing.
            Dim ar(CInt(Me.mobjTextileCategoryMgr.Count() - 1)) As ListViewItem
            Dim i As Integer = 0
            ' Enumerating the collection yields DictionaryEntry pairs; the record is their Value.
            For Each Entry As DictionaryEntry In Me.mobjTextileCategoryMgr
                Dim objTextileCategory As TradEConnectUC.TextileCategory = CType(Entry.Value, TradEConnectUC.TextileCategory)
                ar(i) = New ListViewItem(objTextileCategory.ToString)
                'ListviewItem Tag used to store the key entry of the collection
                ar(i).Tag = objTextileCategory.CategoryCode & objTextileCategory.Country
                ' Index 0 already holds the ToString text, so each inserted subitem lands at the
                ' index of its column (1 = Category Code up to 17 = Description 13).
                ar(i).SubItems.Insert(1, New ListViewItem.ListViewSubItem(Nothing, objTextileCategory.CategoryCode))
                ar(i).SubItems.Insert(2, New ListViewItem.ListViewSubItem(Nothing, objTextileCategory.Country))
                ar(i).SubItems.Insert(3, New ListViewItem.ListViewSubItem(Nothing, objTextileCategory.UOM))
                ar(i).SubItems.Insert(4, New ListViewItem.ListViewSubItem(Nothing, objTextileCategory.QuotaIndicator))
                ar(i).SubItems.Insert(5, New ListViewItem.ListViewSubItem(Nothing, objTextileCategory.Desc1))
                ar(i).SubItems.Insert(6, New ListViewItem.ListViewSubItem(Nothing, objTextileCategory.Desc2))
                ar(i).SubItems.Insert(7, New ListViewItem.ListViewSubItem(Nothing, objTextileCategory.Desc3))
                ar(i).SubItems.Insert(8, New ListViewItem.ListViewSubItem(Nothing, objTextileCategory.Desc4))
                ar(i).SubItems.Insert(9, New ListViewItem.ListViewSubItem(Nothing, objTextileCategory.Desc5))
                ar(i).SubItems.Insert(10, New ListViewItem.ListViewSubItem(Nothing, objTextileCategory.Desc6))
                ar(i).SubItems.Insert(11, New ListViewItem.ListViewSubItem(Nothing, objTextileCategory.Desc7))
                ar(i).SubItems.Insert(12, New ListViewItem.ListViewSubItem(Nothing, objTextileCategory.Desc8))
                ar(i).SubItems.Insert(13, New ListViewItem.ListViewSubItem(Nothing, objTextileCategory.Desc9))
                ar(i).SubItems.Insert(14, New ListViewItem.ListViewSubItem(Nothing, objTextileCategory.Desc10))
                ar(i).SubItems.Insert(15, New ListViewItem.ListViewSubItem(Nothing, objTextileCategory.Desc11))
                ar(i).SubItems.Insert(16, New ListViewItem.ListViewSubItem(Nothing, objTextileCategory.Desc12))
                ar(i).SubItems.Insert(17, New ListViewItem.ListViewSubItem(Nothing, objTextileCategory.Desc13))
                i += 1
                mobjProgressBar.PerformStep()
            Next
            ' BeginUpdate and EndUpdate wrap the bulk AddRange so the list redraws once rather
            ' than once per row.
            lvList.BeginUpdate()
            lvList.Items.AddRange(ar)
            lvList.EndUpdate()

            'Sort by column 0 for listview
            Dim f As New ColumnClickEventArgs(0)
            lvList_ColumnClick(lvList, f)

            ' On an exception the catch skips this and hides the bar itself.
            mobjProgressBar.Visible = False
            lvList.Focus()

            ' The run of spaces pushes the record count to the right inside the caption;
            ' ObjectHasChange rebuilds the same text.
            Me.PaneCaption2.Caption = "Textile Category Code |" & _
                    "                                                                                                   " & _
                    "Total Record Found : " & Me.mobjTextileCategoryMgr.Count

        Catch ex As Exception
            mobjProgressBar.Visible = False
            MessageBox.Show("TradEConnect Error: " & ex.Message & ". Error has been logged", "Textile Category Code Panel")
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CLord.Utilities.CLordExceptionEvent.LogNoPrompt(ex)
            End If
            TradEConnectDC.ErrorDatabase.LogException(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Handles only Add and Modify; other change kinds leave the list as is. Any exception is
    ''' shown and logged, and mbolItemExisted is set.
    ''' </summary>
    Public Sub ObjectHasChange(ByVal sender As Object, ByVal e As TradEConnectUC.ChangedEventArgs)
        Try
            Dim objItem As ListViewItem
            ' The sender is the record that raised ObjectChanged; any other type makes the cast
            ' throw and lands in the catch.
            Dim objTextileCategory As TradEConnectUC.TextileCategory = CType(sender, TradEConnectUC.TextileCategory)

            Select Case e.Change
                Case TradEConnectUC.ChangedEventArgs.eChange.Add
                    ' The record is added to the collection before its row is built, so a failing
                    ' Add leaves the list unchanged.
                    mobjTextileCategoryMgr.Add(objTextileCategory)
                    objItem = New ListViewItem(objTextileCategory.ToString)
                    'ListviewItem Tag used to store the key entry of the collection
                    objItem.Tag = objTextileCategory.CategoryCode & objTextileCategory.Country
                    ' SubItems.Add appends after the item text, which gives the same column order
                    ' as LoadList.
                    objItem.SubItems.Add(objTextileCategory.CategoryCode)
                    objItem.SubItems.Add(objTextileCategory.Country)
                    objItem.SubItems.Add(objTextileCategory.UOM)
                    objItem.SubItems.Add(CStr(objTextileCategory.QuotaIndicator))
                    objItem.SubItems.Add(objTextileCategory.Desc1)
                    objItem.SubItems.Add(objTextileCategory.Desc2)
                    objItem.SubItems.Add(objTextileCategory.Desc3)
                    objItem.SubItems.Add(objTextileCategory.Desc4)
                    objItem.SubItems.Add(objTextileCategory.Desc5)
                    objItem.SubItems.Add(objTextileCategory.Desc6)
                    objItem.SubItems.Add(objTextileCategory.Desc7)
                    objItem.SubItems.Add(objTextileCategory.Desc8)
                    objItem.SubItems.Add(objTextileCategory.Desc9)
                    objItem.SubItems.Add(objTextileCategory.Desc10)
                    objItem.SubItems.Add(objTextileCategory.Desc11)
                    objItem.SubItems.Add(objTextileCategory.Desc12)
                    objItem.SubItems.Add(objTextileCategory.Desc13)
                    lvList.Items.Add(objItem)
                Case TradEConnectUC.ChangedEventArgs.eChange.Modify
                    ' Linear search for the row whose Tag equals the record's current code and
                    ' country; only the first match is updated.
                    For Each objItem In Me.lvList.Items
                        ' Tags are fixed when a row is built, so a record whose code or country
                        ' was changed matches no row and nothing is updated.
                        If Convert.ToString(objItem.Tag) = objTextileCategory.CategoryCode & objTextileCategory.Country Then
                            objItem.SubItems.Item(1).Text = objTextileCategory.CategoryCode
                            objItem.SubItems.Item(2).Text = objTextileCategory.Country
                            objItem.SubItems.Item(3).Text = objTextileCategory.UOM
                            ' The Boolean result is turned into text, so the column shows True or
                            ' False.
                            objItem.SubItems.Item(4).Text = Convert.ToBoolean(objTextileCategory.QuotaIndicator)
                            objItem.SubItems.Item(5).Text = objTextileCategory.Desc1
                            objItem.SubItems.Item(6).Text = objTextileCategory.Desc2
                            objItem.SubItems.Item(7).Text = objTextileCategory.Desc3
                            objItem.SubItems.Item(8).Text = objTextileCategory.Desc4
                            objItem.SubItems.Item(9).Text = objTextileCategory.Desc5
                            objItem.SubItems.Item(10).Text = objTextileCategory.Desc6
                            objItem.SubItems.Item(11).Text = objTextileCategory.Desc7
                            objItem.SubItems.Item(12).Text = objTextileCategory.Desc8
                            objItem.SubItems.Item(13).Text = objTextileCategory.Desc9
                            objItem.SubItems.Item(14).Text = objTextileCategory.Desc10
                            objItem.SubItems.Item(15).Text = objTextileCategory.Desc11
                            objItem.SubItems.Item(16).Text = objTextileCategory.Desc12
                            objItem.SubItems.Item(17).Text = objTextileCategory.Desc13
                            Exit For
                        End If
                    Next objItem
            End Select
            ' Runs after either change kind, so the count follows Add and reflects the collection
            ' after Modify.
            Me.PaneCaption2.Caption = "Textile Category Code |" & _
                    "                                                                                                   " & _
                    "Total Record Found : " & Me.mobjTextileCategoryMgr.Count

        Catch ex As Exception
            Me.mbolItemExisted = True
            MessageBox.Show("TradEConnect Error: " & ex.Message & ". Error has been logged", "Textile Category Code Panel")
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CLord.Utilities.CLordExceptionEvent.LogNoPrompt(ex)
            End If
            TradEConnectDC.ErrorDatabase.LogException(ex)
        End Try
    End Sub
#End Region

#Region "Handle object event"

    Private Sub mfrmTextileCategory_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        mfrmTextileCategory.Closed
        ' Dropping the reference also detaches the WithEvents handler from the closed form.
        mfrmTextileCategory = Nothing
    End Sub

    Private Sub mobjTextileCategory_ObjectChanged(ByVal sender As Object, ByVal e As TradEConnectUC.ChangedEventArgs) Handles _
        mobjTextileCategory.ObjectChanged
        ' The sender, the changed record, is passed on unchanged, and ObjectHasChange casts it.
        ObjectHasChange(sender, e)

    End Sub
#End Region

#Region "Add and Edit"
    ''' <summary>Opens the edit form on a new record; its Save reaches ObjectHasChange through ObjectChanged.</summary>
    Protected Overrides Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The new record goes into the WithEvents field before the form opens, so its
        ' ObjectChanged events reach this panel.
        mobjTextileCategory = New TradEConnectUC.TextileCategory
        mfrmTextileCategory = New TradEConnectUC.TextileCategory.frmTextileCategory(mobjTextileCategory)
        ' ShowDialog blocks until the form closes, so any ObjectChanged raised while saving is
        ' handled before this method returns.
        mfrmTextileCategory.ShowDialog()
    End Sub

    ''' <summary>Opens the edit form on the selected record; its Update reaches ObjectHasChange through ObjectChanged.</summary>
    Protected Overrides Sub EditButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Without a selected row there is no key to look up, so the method returns.
        If lvList.SelectedItems.Count = 0 Then Exit Sub
        ' The record taken from the collection by the row's Tag becomes the WithEvents target, so
        ' its changes route to ObjectHasChange as Modify.
        mobjTextileCategory = mobjTextileCategoryMgr.Item(lvList.SelectedItems(0).Tag)
        mfrmTextileCategory = New TradEConnectUC.TextileCategory.frmTextileCategory(mobjTextileCategory)
        mfrmTextileCategory.ShowDialog()
    End Sub
#End Region
End Class
