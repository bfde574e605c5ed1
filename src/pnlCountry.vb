' Shows the country records held by the shared CountryMgr in a list view, and lets the user add,
' edit and delete them. LoadTitle sets up the captions and calls GetInstanceRefresh. LoadList then
' reads GetInstance, and the rows it builds carry each CountryCode in their Tag, which later
' lookups use as the key. Add and edit open a modal form on the Country held in mobjCountry. That
' object's ObjectChanged event runs ObjectHasChange, which appends a row or rewrites an existing
' one. Each handler shows its failures in a message box and logs them to the error database, and
' to a local log when the user is an administrator.
Imports TradEConnectUC
Imports TradEConnectDC
Imports System.Windows.Forms
Imports CalnoRix.Utilities
 
Public Class pnlCountry
    Inherits CalnoRix.Windows.Control.Base.PaneRight

#Region "Declaration"
    ''' <summary>
    ''' WithEvents means each newly assigned Country has its ObjectChanged handled here and the
    ''' previous one does not, so add and edit must assign this field before opening the form.
    ''' </summary>
    Private WithEvents mobjCountry As Country
    ''' <summary>
    ''' LoadList replaces this with the shared instance, so delete and edit, which look up rows by
    ''' Tag here, need LoadList to have run first.
    ''' </summary>
    Private mobjCountryMgr As CountryMgr
    ''' <summary>
    ''' WithEvents lets the Closed handler drop this reference once the form closes.
    ''' </summary>
    Private WithEvents mfrmCountry As Country.frmCountry
    Private mbolItemExisted As Boolean = False
    ''' <summary>
    ''' It starts as a bar that is on no form, so LoadList can drive it even when MainProgressBar
    ''' was never assigned.
    ''' </summary>
    Private mobjProgressBar As New ProgressBar

    Private mbolCountryState As Boolean
#End Region

#Region "Method"
    ''' <summary>
    ''' Only the assigned value is kept, and the argument in parentheses plays no part; LoadList
    ''' overwrites the field anyway.
    ''' </summary>
    Public WriteOnly Property CountryMgr(ByVal mobjCountryMgr As CountryMgr) As CountryMgr
        Set(ByVal Value As CountryMgr)
            Me.mobjCountryMgr = Value
        End Set
    End Property
    ''' <summary>
    ''' As the default property it also rebinds the ObjectChanged handler, because the field it sets
    ''' is declared WithEvents.
    ''' </summary>
    Default Public WriteOnly Property Country(ByVal mobjCountry As Country) As Country
        Set(ByVal objCountry As Country)
            Me.mobjCountry = objCountry
        End Set
    End Property
    ''' <summary>
    ''' Replacing the pane's own bar makes LoadList report its progress on the caller's bar.
    ''' </summary>
    Public WriteOnly Property MainProgressBar() As ProgressBar
        Set(ByVal mobjProgressBar As ProgressBar)
            Me.mobjProgressBar = mobjProgressBar
        End Set
    End Property
    Public Property CountryState() As Boolean
        Get
            Return mbolCountryState
        End Get
        Set(ByVal New_mbolCountryState As Boolean)
            mbolCountryState = New_mbolCountryState
        End Set
    End Property

#End Region

#Region "ToolStripMenu"

    ''' <summary>
    ''' Menu items reuse the button handlers and pass the button as sender, so both paths behave the
    ''' same way.
    ''' </summary>
    Private Sub AddNewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddNewToolStripMenuItem.Click
        btnAdd_Click(btnAdd, EventArgs.Empty)
    End Sub

    Private Sub EditToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditToolStripMenuItem.Click
        EditButton_Click(btnEdit, EventArgs.Empty)
    End Sub
    ''' <summary>
    ''' Only the first selected row is deleted, and only after the user answers Yes.
    ''' </summary>
    Protected Overrides Sub DeleteButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            If lvList.SelectedItems.Count > 0 Then
                Dim result As DialogResult
                Dim objCountry As Country
                ' The row's Tag holds the CountryCode, which is the key into the manager.
                objCountry = mobjCountryMgr.Item(lvList.SelectedItems(0).Tag)
                result = MessageBox.Show("Do you want to delete the '" & objCountry.CountryCode & "' Country?", _
                                               "Confirm Delete", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If result = DialogResult.Yes Then
                    ' Delete runs before the manager and list are touched, so if it throws, the
                    ' catch leaves both unchanged.
                    objCountry.Delete()
                    mobjCountryMgr.Remove(objCountry.CountryCode)
                    lvList.SelectedItems(0).Remove()
                    ' The caption count is read after the removal, so it drops by one.
                    PaneCaption2.Caption = "Country Code | " & _
                       "                                                                                                   " & _
                       "Total Record Found : " & _
                        mobjCountryMgr.Count()
                End If
            End If
        Catch objException As Exception
            MessageBox.Show("TradEConnect Error: " & objException.Message & ". Error has been logged", "Country")

            ' The local log runs only for administrators, while the database log below runs for
            ' every user.
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRix.Utilities.CalnoRixExceptionEvent.LogNoPrompt(objException)
            End If
            TradEConnectDC.ErrorDatabase.LogException(objException)

        End Try
    End Sub


    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        DeleteButton_Click(btnDelete, EventArgs.Empty)
    End Sub

    Private Sub btnFilters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFilters.Click
    End Sub

    ''' <summary>
    ''' A right click opens the context menu at the click point, expressed in lvList coordinates.
    ''' </summary>
    Private Sub lvList_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvList.MouseClick
        If lvList.Items.Count = -1 Then Exit Sub
        If e.Button = MouseButtons.Right Then
            ' The click offset is added to the display rectangle's origin to give the menu
            ' position.
            Dim lngXNew As Point = lvList.DisplayRectangle.Location
            lngXNew.X = lngXNew.X + e.X
            lngXNew.Y = lngXNew.Y + e.Y
            ContextMenuStrip1.Show(lvList, lngXNew)
        End If

    End Sub
#End Region

#Region "Main Methods"
    ''' <summary>
    ''' Print, duplicate and filter actions are turned off here; the result of the refresh call is
    ''' discarded.
    ''' </summary>
    Public Sub LoadTitle()
        btnDuplicate.Enabled = False
        btnPrint.Enabled = False
        btnFilters.Enabled = False
        PaneCaption1.Caption = "Maintenance - Country Code"
        PaneCaption2.Caption = "Country Code"
        Call TradEConnectUC.CountryMgr.GetInstanceRefresh()

    End Sub

    ''' <summary>
    ''' Rows are built into an array first, then added in one AddRange between BeginUpdate and
    ''' EndUpdate, so the list redraws once.
    ''' </summary>
    Public Sub LoadList()

        Dim Country As Country
        Dim CountryKvp As System.Collections.DictionaryEntry
        Dim i As Integer

        Try
            mobjProgressBar.Visible = True
            mobjProgressBar.Step = 1
            mobjProgressBar.Value = 0

            Me.lvList.AllowColumnReorder = True
            lvList.Sorting = SortOrder.Ascending

            ' Columns are created only on the first call, so reloading keeps any order the user
            ' set by dragging.
            If lvList.Columns.Count = 0 Then
                With Me.lvList
                    .Columns.Add("Country Code", 80, HorizontalAlignment.Left)
                    .Columns.Add("Country Name", 250, HorizontalAlignment.Left)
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

            ' Clearing first stops a reload from duplicating rows.
            lvList.Items.Clear()
            mobjCountryMgr = TradEConnectUC.CountryMgr.GetInstance

            ' With Step 1 and Maximum equal to the count, one PerformStep per record fills the bar
            ' exactly; for example, 4 records take it from 0 to 4.
            mobjProgressBar.Maximum() = mobjCountryMgr.Count

            ' The upper bound is Count - 1: 3 countries give slots 0 to 2, and 0 countries give an
            ' empty array, so AddRange adds nothing.
            Dim arlistItem(mobjCountryMgr.Count - 1) As ListViewItem

            i = 0
            For Each CountryKvp In mobjCountryMgr
                Country = CType(CountryKvp.Value, Country)

                ' Cell 0 shows ToString, while the Tag stores CountryCode for lookups.
                arlistItem(i) = New ListViewItem(Country.ToString)
                arlistItem(i).Tag = Country.CountryCode
                ' Inserting at 1 through 12, in order, after cell 0 gives 13 cells matching the 13
                ' columns.
                arlistItem(i).SubItems.Insert(1, New ListViewItem.ListViewSubItem(Nothing, Country.CountryName))
                arlistItem(i).SubItems.Insert(2, New ListViewItem.ListViewSubItem(Nothing, Country.POImportIndicator))
                arlistItem(i).SubItems.Insert(3, New ListViewItem.ListViewSubItem(Nothing, Country.POExportIndicator))
                arlistItem(i).SubItems.Insert(4, New ListViewItem.ListViewSubItem(Nothing, Country.POBothIndicator))
                arlistItem(i).SubItems.Insert(5, New ListViewItem.ListViewSubItem(Nothing, Country.PODescription))
                arlistItem(i).SubItems.Insert(6, New ListViewItem.ListViewSubItem(Nothing, Country.ReleaseNumber))
                arlistItem(i).SubItems.Insert(7, New ListViewItem.ListViewSubItem(Nothing, Country.ReleaseDate))
                arlistItem(i).SubItems.Insert(8, New ListViewItem.ListViewSubItem(Nothing, Country.PreviousReleaseNumber))
                arlistItem(i).SubItems.Insert(9, New ListViewItem.ListViewSubItem(Nothing, Country.PreviousReleaseDate))
                arlistItem(i).SubItems.Insert(10, New ListViewItem.ListViewSubItem(Nothing, Country.ReferenceID))
                arlistItem(i).SubItems.Insert(11, New ListViewItem.ListViewSubItem(Nothing, Country.EffectiveDate))
                arlistItem(i).SubItems.Insert(12, New ListViewItem.ListViewSubItem(Nothing, Country.ExpiryDate))

                i = i + 1
                mobjProgressBar.PerformStep()

            Next

            lvList.BeginUpdate()
            lvList.Items.AddRange(arlistItem)
            lvList.EndUpdate()

            ' This calls the column-click handler for column 0, as though the user had clicked the
            ' Country Code header.
            Dim objEArgs As New ColumnClickEventArgs(0)
            lvList_ColumnClick(lvList, objEArgs)


            mobjProgressBar.Visible = False
            lvList.Focus()
            PaneCaption2.Caption = "Country Code | " & _
                                "                                                                                                   " & _
                                "Total Record Found : " & _
                                 mobjCountryMgr.Count()
        Catch objException As Exception
            MessageBox.Show("TradEConnect Error: " & objException.Message & ". Error has been logged", "Country Code Panel")
            mobjProgressBar.Visible = False
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRix.Utilities.CalnoRixExceptionEvent.LogNoPrompt(objException)
            End If
            TradEConnectDC.ErrorDatabase.LogException(objException)

        Finally

        End Try


    End Sub

    ''' <summary>
    ''' The sender is the Country that raised the event. ItemAdd adds it to the manager and appends
    ''' a row laid out like LoadList's rows. ItemEdit rewrites cells 1 to 12 of the row whose Tag
    ''' matches; cell 0 is not refreshed. Any other change only updates the caption.
    ''' </summary>
    Public Sub ObjectHasChange(ByVal sender As Object, ByVal e As ChangedEventArgs)

        Try
            Dim mobjCountry As Country
            Dim lviCountry As ListViewItem

            ' Assigning an Object to a Country field is a conversion, so a sender of another type
            ' throws into the catch.
            mobjCountry = sender

            Select Case e.Change
                Case e.eChange.ItemAdd
                    ' Add runs before the row is built, so a failure there leaves the list without
                    ' the new row.
                    mobjCountryMgr.Add(mobjCountry)
                    lviCountry = New ListViewItem(mobjCountry.ToString)
                    lviCountry.Tag = mobjCountry.CountryCode
                    lviCountry.SubItems.Add(mobjCountry.CountryName)
                    lviCountry.SubItems.Add(mobjCountry.POImportIndicator)
                    lviCountry.SubItems.Add(mobjCountry.POExportIndicator)
                    lviCountry.SubItems.Add(mobjCountry.POBothIndicator)
                    lviCountry.SubItems.Add(mobjCountry.PODescription)
                    lviCountry.SubItems.Add(mobjCountry.ReleaseNumber)
                    lviCountry.SubItems.Add(mobjCountry.ReleaseDate)
                    lviCountry.SubItems.Add(mobjCountry.PreviousReleaseNumber)
                    lviCountry.SubItems.Add(mobjCountry.PreviousReleaseDate)
                    lviCountry.SubItems.Add(mobjCountry.ReferenceID)
                    lviCountry.SubItems.Add(mobjCountry.EffectiveDate)
                    lviCountry.SubItems.Add(mobjCountry.ExpiryDate)

                    lvList.Items.Add(lviCountry)
                Case e.eChange.ItemEdit
                    Dim lviItem As ListViewItem
                    For Each lviItem In lvList.Items
                        ' Tags are compared as strings, and Exit For stops at the first match.
                        If Convert.ToString(lviItem.Tag) = _
                           mobjCountry.CountryCode Then
                            lviItem.SubItems(1).Text = mobjCountry.CountryName
                            ' Passing each indicator through Convert.ToBoolean makes the cell read
                            ' True or False.
                            lviItem.SubItems(2).Text = Convert.ToBoolean(mobjCountry.POImportIndicator)
                            lviItem.SubItems(3).Text = Convert.ToBoolean(mobjCountry.POExportIndicator)
                            lviItem.SubItems(4).Text = Convert.ToBoolean(mobjCountry.POBothIndicator)
                            lviItem.SubItems(5).Text = mobjCountry.PODescription
                            lviItem.SubItems(6).Text = mobjCountry.ReleaseNumber
                            lviItem.SubItems(7).Text = mobjCountry.ReleaseDate
                            lviItem.SubItems(8).Text = mobjCountry.PreviousReleaseNumber
                            lviItem.SubItems(9).Text = mobjCountry.PreviousReleaseDate
                            lviItem.SubItems(10).Text = mobjCountry.ReferenceID
                            lviItem.SubItems(11).Text = mobjCountry.EffectiveDate
                            lviItem.SubItems(12).Text = mobjCountry.ExpiryDate

                            Exit For
                        End If
                    Next

            End Select

            ' The count is read after any add, so it includes the new record.
            PaneCaption2.Caption = "Country Code | " & _
                               "                                                                                                   " & _
                               "Total Record Found : " & _
                                mobjCountryMgr.Count()


        Catch objException As Exception
            ' Failures here are shown and logged, and set mbolItemExisted.
            mbolItemExisted = True
            MessageBox.Show("TradEConnect Error: " & objException.Message & ". Error has been logged", "Country")
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRix.Utilities.CalnoRixExceptionEvent.LogNoPrompt(objException)
            End If
            TradEConnectDC.ErrorDatabase.LogException(objException)
        End Try


    End Sub
#End Region

#Region "Event"
    ''' <summary>
    ''' Clearing the reference after close lets the next add or edit create a fresh form.
    ''' </summary>
    Private Sub mfrmCountry_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles mfrmCountry.Closed
        mfrmCountry = Nothing
    End Sub

    ''' <summary>
    ''' Only the Country currently in mobjCountry reaches here, because the handler follows the
    ''' WithEvents field.
    ''' </summary>
    Private Sub mobjCountry_ObjectChanged(ByVal sender As Object, ByVal e As TradEConnectUC.ChangedEventArgs) Handles mobjCountry.ObjectChanged
        ObjectHasChange(sender, e)
    End Sub
#End Region
#Region "Add and Edit"
    ''' <summary>Opens the edit form on a new record; its Save reaches ObjectHasChange through ObjectChanged.</summary>
    Protected Overrides Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        mobjCountry = New Country
        mfrmCountry = New Country.frmCountry(mobjCountry)
        ' ShowDialog blocks until the form closes, so any ObjectHasChange raised by a save
        ' finishes before this returns.
        mfrmCountry.ShowDialog()
    End Sub

    ''' <summary>Opens the edit form on the selected record; its Update reaches ObjectHasChange through ObjectChanged.</summary>
    Protected Overrides Sub EditButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' With nothing selected there is nothing to edit.
        If lvList.SelectedItems.Count = 0 Then Exit Sub
        ' The Tag of the first selected row is the CountryCode key into the manager.
        mobjCountry = mobjCountryMgr.Item(lvList.SelectedItems(0).Tag)
        mfrmCountry = New Country.frmCountry(mobjCountry)
        mfrmCountry.ShowDialog()
    End Sub
#End Region
End Class
