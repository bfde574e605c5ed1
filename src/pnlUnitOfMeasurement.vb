' Runs a maintenance pane that lists units of measurement in a list view, with each row keyed by
' the unit's code stored in its Tag. LoadTitle calls GetInstanceRefresh on the manager before
' LoadList fetches the manager with GetInstance and fills the list in one batch, stepping the
' supplied progress bar. Add and Edit open a modal form on mobjUnitOfMeasurement, and that
' object's ObjectChanged event is routed to ObjectHasChange, which updates the manager and the
' rows in place. Delete, LoadList and ObjectHasChange catch exceptions, show them, log them for
' administrators and always record them in the error database.
Option Strict Off
Option Explicit On
Imports TradEConnectUC
Imports TradEConnectDC

Public Class pnlUnitOfMeasurement
    Inherits CalnoRix.Windows.Control.Base.PaneRight

#Region " Windows Form Designer generated code "

#End Region

#Region " Member Variable "

    ''' <summary>
    ''' WithEvents means that assigning a new object here moves the ObjectChanged subscription to
    ''' it, so only the unit most recently opened by Add or Edit raises events into this pane.
    ''' </summary>
    Private WithEvents mobjUnitOfMeasurement As TradEConnectUC.UnitOfMeasurement
    ''' <summary>
    ''' Looked up and removed by UOMCode, which matches the value kept in each row's Tag. LoadList
    ''' overwrites whatever the property setter stored here.
    ''' </summary>
    Private mobjUnitOfMeasurementMgr As TradEConnectUC.UnitOfMeasurementMgr
    ''' <summary>
    ''' Declared WithEvents so that its Closed event can clear this reference.
    ''' </summary>
    Private WithEvents mfrmUnitOfMeasurement As UnitOfMeasurement.frmUnitOfMeasurement


    Private mbolItemExisted As Boolean = False

#End Region


    Default WriteOnly Property UnitOfMeasurement(ByVal mobjUnitOfMeasurement As TradEConnectUC.UnitOfMeasurement) As TradEConnectUC.UnitOfMeasurement
        Set(ByVal Value As TradEConnectUC.UnitOfMeasurement)
            Me.mobjUnitOfMeasurement = Value
        End Set
    End Property

    WriteOnly Property UnitOfMeasurementMgr(ByVal mobjUnitOfMeasurementMgr As TradEConnectUC.UnitOfMeasurementMgr) As TradEConnectUC.UnitOfMeasurementMgr
        Set(ByVal Value As TradEConnectUC.UnitOfMeasurementMgr)
            Me.mobjUnitOfMeasurementMgr = Value
        End Set
    End Property

    ''' <summary>
    ''' A standalone bar is used until MainProgressBar supplies the host's bar. LoadList shows,
    ''' steps and hides whichever bar is assigned.
    ''' </summary>
    Private mobjProgressBar As New ProgressBar

    WriteOnly Property MainProgressBar() As ProgressBar
        Set(ByVal Value As ProgressBar)
            mobjProgressBar = Value
        End Set
    End Property

    Private Sub AddNewToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddNewToolStripMenuItem.Click
        ' The menu items reuse the button handlers and pass the matching button as sender.
        btnAdd_Click(Me.btnAdd, System.EventArgs.Empty)
    End Sub

    Private Sub EditToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditToolStripMenuItem.Click
        EditButton_Click(Me.btnEdit, System.EventArgs.Empty)
    End Sub

    Protected Overrides Sub DeleteButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            If Me.lvList.SelectedItems.Count > 0 Then
                Dim mobjUOM As TradEConnectUC.UnitOfMeasurement
                Dim MyReturn As DialogResult

                ' Only the first selected row is acted on. Its Tag holds the UOMCode that the
                ' manager uses as its key.
                mobjUOM = Me.mobjUnitOfMeasurementMgr.Item(Me.lvList.SelectedItems(0).Tag)
                MyReturn = MessageBox.Show("Do you want to delete the '" & mobjUOM.UOMCode & "' Unit Of Measurement?", "Confirm Delete", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

                ' The order matters. The persisted record is deleted first, then the manager
                ' entry, then the row. If Delete throws, the manager and the list stay unchanged
                ' and the catch reports the error.
                If MyReturn = Windows.Forms.DialogResult.Yes Then
                    mobjUOM.Delete()
                    Me.mobjUnitOfMeasurementMgr.Remove(mobjUOM.UOMCode)
                    Me.lvList.SelectedItems(0).Remove()
                    ' The count is read after Remove, so it shows the new total.
                    PaneCaption2.Caption = "Unit of Measurement Code |                                                                                                   Total Record Found : " & mobjUnitOfMeasurementMgr.Count
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("TradEConnect Error: " & ex.Message & ". Error has been logged", "Unit of Measurement Code Panel")
            ' LogNoPrompt runs only for administrators, while ErrorDatabase logging runs for every
            ' user.
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRix.Utilities.CalnoRixExceptionEvent.LogNoPrompt(ex)
            End If
            Call ErrorDatabase.LogException(ex)

        End Try
    End Sub

    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        DeleteButton_Click(Me.btnDelete, System.EventArgs.Empty)
    End Sub

    Private Sub btnFilters_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFilters.Click

    End Sub

    Private Sub lvList_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvList.MouseClick
        If Me.lvList.Items.Count = -1 Then
            Exit Sub
        End If

        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' The menu is placed at the click point, offset by the origin of the list's display
            ' rectangle, in lvList coordinates.
            Dim p As Point = Me.lvList.DisplayRectangle.Location
            p.X += e.X
            p.Y += e.Y
            ContextMenuStrip1.Show(Me.lvList, p)
        End If
    End Sub

    Public Sub LoadTitle()
        Me.btnDuplicate.Enabled = False
        Me.btnPrint.Enabled = False
        Me.btnFilters.Enabled = False
        Me.PaneCaption1.Caption = "Maintenance - Unit Of Measurement Code"
        Me.PaneCaption2.Caption = "Unit Of Measurement Code"
        ' LoadList calls GetInstance after this, so LoadTitle is expected to run first.
        TradEConnectUC.UnitOfMeasurementMgr.GetInstanceRefresh()
    End Sub

    Public Sub LoadList()
        Dim mmatUOMCode As TradEConnectUC.UnitOfMeasurement
        Dim mmct As Integer
        Dim mlstItem() As ListViewItem
        Dim mdctUOMCode As DictionaryEntry

        Dim mobjColumn As ColumnClickEventArgs

        Try
            Me.mobjProgressBar.Visible = True
            Me.mobjProgressBar.Step = 1
            Me.mobjProgressBar.Value = 0


            Me.lvList.AllowColumnReorder = True
            Me.lvList.Sorting = System.Windows.Forms.SortOrder.Ascending

            ' Columns are created only on the first load, so repeated loads do not duplicate them.
            ' Items are cleared on every load.
            If Me.lvList.Columns.Count = 0 Then
                With Me.lvList
                    .Columns.Add("UOM Code", 80, HorizontalAlignment.Left)
                    .Columns.Add("UOM Description", 120, HorizontalAlignment.Left)
                End With
            End If
            Me.lvList.Items.Clear()

            mobjUnitOfMeasurementMgr = TradEConnectUC.UnitOfMeasurementMgr.GetInstance()
            ' Maximum equals the entry count and Step is 1, so one PerformStep per entry fills the
            ' bar. For example, 25 units take 25 steps.
            Me.mobjProgressBar.Maximum = mobjUnitOfMeasurementMgr.Count
            ' With zero entries, this becomes ReDim(-1), which gives an empty array, so AddRange
            ' adds nothing.
            ReDim mlstItem(mobjUnitOfMeasurementMgr.Count - 1)
            mmct = 0

            For Each mdctUOMCode In Me.mobjUnitOfMeasurementMgr
                ' The manager enumerates DictionaryEntry pairs, and the unit itself is the Value.
                mmatUOMCode = CType(mdctUOMCode.Value, TradEConnectUC.UnitOfMeasurement)
                ' The visible text comes from ToString, but lookups by Delete, Edit and
                ' ObjectHasChange use the Tag, not this text.
                mlstItem(mmct) = New ListViewItem(mmatUOMCode.ToString)
                mlstItem(mmct).Tag = mmatUOMCode.UOMCode
                ' Sub-item 0 is the row's own text, so inserting at index 1 places the description
                ' under the second column.
                mlstItem(mmct).SubItems.Insert(1, New Windows.Forms.ListViewItem.ListViewSubItem(Nothing, mmatUOMCode.UOMDescription))
                mmct = mmct + 1

                Me.mobjProgressBar.PerformStep()
            Next

            ' Adding all rows in a single AddRange between BeginUpdate and EndUpdate avoids a
            ' redraw for each item.
            Me.lvList.BeginUpdate()
            Me.lvList.Items.AddRange(mlstItem)
            Me.lvList.EndUpdate()

            'sort the first column by default
            mobjColumn = New ColumnClickEventArgs(0)
            lvList_ColumnClick(Me.lvList, mobjColumn)

            Me.mobjProgressBar.Visible = False

            Me.lvList.Focus()
            PaneCaption2.Caption = "Unit of Measurement Code |                                                                                                   Total Record Found : " & mobjUnitOfMeasurementMgr.Count

        Catch ex As Exception
            ' Hides the bar so it is not left visible partway through a failed load.
            Me.mobjProgressBar.Visible = False
            MessageBox.Show("TradEConnect Error: " & ex.Message & ". Error has been logged", "Unit of Measurement Code Panel")
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRix.Utilities.CalnoRixExceptionEvent.LogNoPrompt(ex)
            End If
            Call ErrorDatabase.LogException(ex)
        Finally
        End Try

    End Sub

    Public Sub ObjectHasChange(ByVal sender As Object, ByVal e As ChangedEventArgs)
        Try
            Dim mobjUOM As TradEConnectUC.UnitOfMeasurement = CType(sender, TradEConnectUC.UnitOfMeasurement)
            ' Only Added and Edited change the list. Any other kind of change only refreshes the
            ' caption.
            Select Case e.Change
                Case ChangedEventArgs.eChange.Added
                    ' The manager is updated before the row is added. If Add throws, no row is
                    ' added and the catch sets mbolItemExisted and reports the error.
                    Me.mobjUnitOfMeasurementMgr.Add(mobjUOM)

                    Dim mlstFormItem As ListViewItem
                    mlstFormItem = New ListViewItem(mobjUOM.ToString)
                    mlstFormItem.Tag = mobjUOM.UOMCode
                    ' For a new item this lands at sub-item index 1, which is the index the Edited
                    ' branch writes to.
                    mlstFormItem.SubItems.Add(mobjUOM.UOMDescription)
                    Me.lvList.Items.Add(mlstFormItem)

                Case ChangedEventArgs.eChange.Edited
                    Dim mlstFormItem As ListViewItem
                    For Each mlstFormItem In Me.lvList.Items
                        ' Tag is converted to a string for the comparison. Only the first matching
                        ' row is updated.
                        If Convert.ToString(mlstFormItem.Tag) = mobjUOM.UOMCode Then
                            mlstFormItem.SubItems(1).Text = mobjUOM.UOMDescription

                            Exit For
                        End If
                    Next
            End Select
            PaneCaption2.Caption = "Unit of Measurement Code |                                                                                                   Total Record Found : " & mobjUnitOfMeasurementMgr.Count

        Catch ex As Exception
            ' Any exception here, including a failed cast of sender, is shown and logged.
            ' It also sets this flag.
            mbolItemExisted = True
            MessageBox.Show("TradEConnect Error: " & ex.Message & ". Error has been logged", "Unit of Measurement Code Panel")
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRix.Utilities.CalnoRixExceptionEvent.LogNoPrompt(ex)
            End If
            Call ErrorDatabase.LogException(ex)
        End Try
    End Sub


    Private Sub mfrmUnitOfMeasurement_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles mfrmUnitOfMeasurement.Closed
        ' Clearing the WithEvents field also detaches its Closed handler.
        mfrmUnitOfMeasurement = Nothing
    End Sub

    Private Sub mobjUnitOfMeasurement_ObjectChanged(ByVal sender As Object, ByVal e As TradEConnectUC.ChangedEventArgs) Handles mobjUnitOfMeasurement.ObjectChanged
        ' Forwards the event from the unit currently held in mobjUnitOfMeasurement.
        ObjectHasChange(sender, e)
    End Sub

#Region "Add and Edit"
    ''' <summary>Opens the edit form on a new record; its Save reaches ObjectHasChange through ObjectChanged.</summary>
    Protected Overrides Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        ' The new object is assigned to the WithEvents field before the form is created, so its
        ' ObjectChanged is already wired when the form saves.
        mobjUnitOfMeasurement = New TradEConnectUC.UnitOfMeasurement
        mfrmUnitOfMeasurement = New UnitOfMeasurement.frmUnitOfMeasurement(mobjUnitOfMeasurement)
        mfrmUnitOfMeasurement.ShowDialog()
    End Sub

    ''' <summary>Opens the edit form on the selected record; its Update reaches ObjectHasChange through ObjectChanged.</summary>
    Protected Overrides Sub EditButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' With nothing selected there is no Tag to look up, so nothing opens.
        If lvList.SelectedItems.Count = 0 Then Exit Sub
        mobjUnitOfMeasurement = mobjUnitOfMeasurementMgr.Item(lvList.SelectedItems(0).Tag)
        mfrmUnitOfMeasurement = New UnitOfMeasurement.frmUnitOfMeasurement(mobjUnitOfMeasurement)
        ' ShowDialog is modal, so the list cannot change while the record is being edited.
        mfrmUnitOfMeasurement.ShowDialog()
    End Sub
#End Region
End Class
