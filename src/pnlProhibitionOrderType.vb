' Maintains the list of prohibition order types shown in a right-hand pane. LoadTitle sets the
' captions, disables buttons the pane does not use and calls the manager's GetInstanceRefresh.
' LoadList then fills the list view from the manager, one row per record, with the record's code
' kept in the row's Tag. Add and Edit open a modal form on a record held in a WithEvents field, so
' that record's ObjectChanged event runs ObjectHasChange, which adds or updates the matching row.
' Delete asks for confirmation, deletes the record, then removes it from both the manager and the
' list, and every handler reports and logs its failures the same way.
Imports CLord.Windows.Forms
Imports System.Windows.Forms
Imports CLord.Windows.Control.Base
Imports CLord.Windows.Control.Base.Others
Imports CLord.Windows.Control.Base.Tree
Imports ProhibitionOrderType.frmProhibitionOrderType

Public Class pnlProhibitionOrderType
    Inherits PaneRight

    ''' <summary>
    ''' Because this field is WithEvents, assigning a record here (a new one on Add, the selected
    ''' one on Edit) detaches the previous record's ObjectChanged handler and attaches the new one.
    ''' </summary>
    Private WithEvents mobjProhibitionOrderType As TradEConnectUC.ProhibitionOrderType
    ''' <summary>
    ''' Collection keyed by PO type code; delete, edit and Added changes use its Item, Remove and
    ''' Add, and every caption shows its Count rather than the number of list rows.
    ''' </summary>
    Private mobjProhibitionOrderTypeMgr As TradEConnectUC.ProhibitionOrderTypeMgr
    Private WithEvents mfrmProhibitionOrderType As TradEConnectUC.ProhibitionOrderType.frmProhibitionOrderType
    Private mbolItemExisted As Boolean = False
    ''' <summary>
    ''' Starts as a private bar on no form, so LoadList's progress steps are not seen until the host
    ''' passes its own bar through MainProgressBar.
    ''' </summary>
    Private mobjProgressBar As New System.Windows.Forms.ProgressBar

    ''' <summary>
    ''' Stores Value in the WithEvents field, so changes to that record are routed to
    ''' ObjectHasChange like those made after Add or Edit.
    ''' </summary>
    Default Public WriteOnly Property ProhibitionOrderType(ByVal mobjProhibitionOrderType As TradEConnectUC.ProhibitionOrderType) As TradEConnectUC.ProhibitionOrderType
        Set(ByVal Value As TradEConnectUC.ProhibitionOrderType)
            Me.mobjProhibitionOrderType = Value
        End Set
    End Property

    ''' <summary>
    ''' LoadList replaces this value with the shared GetInstance result, so a manager set here only
    ''' lasts until the next LoadList call.
    ''' </summary>
    Public WriteOnly Property ProhibitionOrderTypeMgr(ByVal mobjProhibitionOrderTypeMgr As TradEConnectUC.ProhibitionOrderTypeMgr) As TradEConnectUC.ProhibitionOrderTypeMgr
        Set(ByVal Value As TradEConnectUC.ProhibitionOrderTypeMgr)
            Me.mobjProhibitionOrderTypeMgr = Value
        End Set
    End Property

    ''' <summary>
    ''' Set this before LoadList; otherwise LoadList shows and steps the private bar.
    ''' </summary>
    Public WriteOnly Property MainProgressBar() As System.Windows.Forms.ProgressBar
        Set(ByVal Value As System.Windows.Forms.ProgressBar)
            mobjProgressBar = Value
        End Set
    End Property

    Private Sub AddNewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddNewToolStripMenuItem.Click
        ' The context menu entries call the button handlers directly, passing the matching button
        ' as sender.
        btnAdd_Click(btnAdd, System.EventArgs.Empty)
    End Sub

    Private Sub EditToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditToolStripMenuItem.Click
        EditButton_Click(btnEdit, System.EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Only the first selected row is acted on, even when several are selected; its Tag code is the
    ''' key used to fetch the record from the manager.
    ''' </summary>
    Protected Overrides Sub DeleteButton_Click(sender As Object, e As EventArgs)
        Try
            ' Check to make sure that the has been selected for deleting

            If lvList.SelectedItems.Count > 0 Then
                Dim mobjProhibitionOrderType As TradEConnectUC.ProhibitionOrderType = mobjProhibitionOrderTypeMgr.Item(lvList.SelectedItems(0).Tag)
                Dim result As DialogResult
                result = MessageBox.Show("Do you want to delete the '" & mobjProhibitionOrderType.POTypeCode & "' PO Type?", _
                                                  "Confirm Delete", _
                                                  MessageBoxButtons.YesNo, _
                                                  MessageBoxIcon.Question)
                ' Now check the user's choice, being determined by the DialogResult

                If result = Windows.Forms.DialogResult.Yes Then

                    With mobjProhibitionOrderType
                        ' The record is deleted first, so if Delete throws, the manager entry and
                        ' the row both stay and the Catch reports the error.
                        .Delete()
                    End With

                    ' Removed by the same code that the row's Tag holds, which keeps the manager
                    ' and the list in step before the caption recount.
                    mobjProhibitionOrderTypeMgr.Remove(mobjProhibitionOrderType.POTypeCode)
                    lvList.SelectedItems(0).Remove()

                    ' List in my tree the number of ListViewItem which exist
                    PaneCaption2.Caption = "Prohibition Order Type |                                                                                                   " & _
                        "Total Record Found : " & mobjProhibitionOrderTypeMgr.Count
                End If

            End If
        Catch objException As Exception
            MessageBox.Show("TradEConnect Error: " & objException.Message & ". Error has been logged", "Prohibition Order Type Panel")

            ' Every failure is written to the error database, and only administrators also get the
            ' CLord logger.
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CLord.Utilities.CLordExceptionEvent.LogNoPrompt(objException)
            End If

            TradEConnectDC.ErrorDatabase.LogException(objException)
        End Try
    End Sub

    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        DeleteButton_Click(btnDelete, System.EventArgs.Empty)
    End Sub

    Private Sub btnFilters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFilters.Click
    End Sub


    Private Sub lvList_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvList.MouseClick
        If lvList.Items.Count = -1 Then
            Exit Sub
        End If

        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' The menu point is the view's display origin plus the click offset; with the origin
            ' at (0,0), a right-click at (40,12) opens the menu at (40,12) within lvList.
            Dim objPoint As Point = lvList.DisplayRectangle.Location
            objPoint.X += e.X
            objPoint.Y += e.Y
            ContextMenuStrip1.Show(lvList, objPoint)
        End If
    End Sub

    ''' <summary>
    ''' Disables the duplicate, print and filter buttons, then calls the manager's
    ''' GetInstanceRefresh, separately from the GetInstance call that LoadList makes.
    ''' </summary>
    Public Sub LoadTitle()
        btnDuplicate.Enabled = False
        btnPrint.Enabled = False
        btnFilters.Enabled = False
        ' List the Caption
        PaneCaption1.Caption = "Maintenance - Prohibition Order Type"
        PaneCaption2.Caption = "Prohibition Order Type"
        TradEConnectUC.ProhibitionOrderTypeMgr.GetInstanceRefresh()
    End Sub

    Public Sub LoadList()
        Try
            ' The bar is hidden again on both the success path and the Catch path.
            mobjProgressBar.Visible = True
            mobjProgressBar.Step = 1
            mobjProgressBar.Value = 0

            lvList.AllowColumnReorder = True
            lvList.Sorting = System.Windows.Forms.SortOrder.Ascending


            '---Determine if there are any columns in the ListView; 
            'if not, add them. 
            If lvList.Columns.Count = 0 Then
                ' Headers are added only on the first load, so repeated LoadList calls rebuild the
                ' rows without duplicating the columns.
                With lvList
                    ' Make the column headings
                    .Columns.Add("PO Type Code", 100, HorizontalAlignment.Left)
                    .Columns.Add("PO Type Description", 250, HorizontalAlignment.Left)
                End With
            End If
            lvList.Items.Clear()

            mobjProhibitionOrderTypeMgr = TradEConnectUC.ProhibitionOrderTypeMgr.GetInstance
            ' Maximum equals the record count and Step is 1, so with 5 records the bar reaches 5
            ' after five PerformStep calls.
            mobjProgressBar.Maximum = mobjProhibitionOrderTypeMgr.Count
            '------Add ListViewItems to the ListView.
            Dim arrProhibitionOrderType(mobjProhibitionOrderTypeMgr.Count - 1) As System.Windows.Forms.ListViewItem
            Dim lngi As Integer = 0


            ' The manager enumerates as DictionaryEntry pairs, and each Value is cast to a record.
            For Each objEntry As DictionaryEntry In mobjProhibitionOrderTypeMgr
                Dim objProhibitionOrderType As TradEConnectUC.ProhibitionOrderType
                objProhibitionOrderType = CType(objEntry.Value, TradEConnectUC.ProhibitionOrderType)

                With objProhibitionOrderType
                    ' The row text comes from the record's ToString, but all later lookups go
                    ' through Tag, which holds POTypeCode.
                    arrProhibitionOrderType(lngi) = New ListViewItem(.ToString)
                    arrProhibitionOrderType(lngi).Tag = .POTypeCode
                    ' Index 1 puts the description right after the item's own text subitem, which
                    ' fills the second column.
                    arrProhibitionOrderType(lngi).SubItems.Insert(1, New ListViewItem.ListViewSubItem(Nothing, .POTypeDescription))
                End With
                lngi = lngi + 1
                mobjProgressBar.PerformStep()
            Next

            ' Add the ListViewItems.
            lvList.BeginUpdate()
            ' Adding all rows in one AddRange inside BeginUpdate and EndUpdate means the view
            ' redraws once, not once per record.
            lvList.Items.AddRange(arrProhibitionOrderType)
            lvList.EndUpdate()

            Dim objColumn As New System.Windows.Forms.ColumnClickEventArgs(0)
            ' Calls the column-click handler as though the header of column 0 were clicked, after
            ' all the rows are in place.
            lvList_ColumnClick(lvList, objColumn)

            mobjProgressBar.Visible = False
            lvList.Focus()
            PaneCaption2.Caption = "Prohibition Order Type |                                                                                                   " & _
                "Total Record Found : " & mobjProhibitionOrderTypeMgr.Count
        Catch objException As Exception
            mobjProgressBar.Visible = False
            MessageBox.Show("TradEConnect Error: " & objException.Message & ". Error has been logged", "Prohibition Order Type Panel")
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CLord.Utilities.CLordExceptionEvent.LogNoPrompt(objException)
            End If
            TradEConnectDC.ErrorDatabase.LogException(objException)
        End Try
    End Sub

    ''' <summary>
    ''' An Added change registers the record and appends a row built like LoadList's. An Edited
    ''' change scans for the first row whose Tag equals the code and rewrites only its description
    ''' column. If no row matches, nothing changes, and any other change kind only refreshes the
    ''' caption.
    ''' </summary>
    Public Sub ObjectHasChange(ByVal sender As Object, ByVal e As TradEConnectUC.ChangedEventArgs)
        Try
            Dim objProhibitionOrderType As TradEConnectUC.ProhibitionOrderType = CType(sender, TradEConnectUC.ProhibitionOrderType)
            With objProhibitionOrderType
                Select Case e.Change
                    Case TradEConnectUC.ChangedEventArgs.eChange.Added
                        ' The record goes into the manager before its row is created, so if Add
                        ' throws, no row appears and the Catch path runs.
                        mobjProhibitionOrderTypeMgr.Add(objProhibitionOrderType)
                        Dim lvli As ListViewItem = New ListViewItem(objProhibitionOrderType.ToString)
                        lvli.Tag = .POTypeCode
                        lvli.SubItems.Add(objProhibitionOrderType.POTypeDescription)
                        lvList.Items.Add(lvli)
                    Case TradEConnectUC.ChangedEventArgs.eChange.Edited
                        For Each item As ListViewItem In lvList.Items
                            If Convert.ToString(item.Tag) = objProhibitionOrderType.POTypeCode Then
                                item.SubItems(1).Text = objProhibitionOrderType.POTypeDescription
                                Exit For
                            End If
                        Next
                End Select
                PaneCaption2.Caption = "Prohibition Order Type |                                                                                                   " & _
"Total Record Found : " & mobjProhibitionOrderTypeMgr.Count

            End With
        Catch ex As Exception
            ' Any failure here sets the flag and is reported and logged like the other handlers.
            mbolItemExisted = True
            MessageBox.Show("TradEConnect Error: " & ex.Message & ". Error has been logged", "Prohibition Order Type Panel")
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CLord.Utilities.CLordExceptionEvent.LogNoPrompt(ex)
            End If
            TradEConnectDC.ErrorDatabase.LogException(ex)
        End Try
    End Sub

    Private Sub mfrmProhibitionOrderType_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles mfrmProhibitionOrderType.Closed
        ' Assigning Nothing to the WithEvents field also detaches this Closed handler from the
        ' closed form.
        mfrmProhibitionOrderType = Nothing
    End Sub

    Private Sub mobjProhibitionOrderType_ObjectChanged(ByVal sender As Object, ByVal e As TradEConnectUC.ChangedEventArgs) Handles mobjProhibitionOrderType.ObjectChanged
        Me.ObjectHasChange(sender, e)
    End Sub
#Region "Add and Edit"
    ''' <summary>Opens the edit form on a new record; its Save reaches ObjectHasChange through ObjectChanged.</summary>
    Protected Overrides Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        ' The new record is assigned to the WithEvents field before the form exists, so its
        ' ObjectChanged is wired before the form can raise it.
        mobjProhibitionOrderType = New TradEConnectUC.ProhibitionOrderType
        mfrmProhibitionOrderType = New TradEConnectUC.ProhibitionOrderType.frmProhibitionOrderType(mobjProhibitionOrderType)
        ' ShowDialog blocks until the form closes, and list updates arrive through ObjectChanged
        ' while the dialog is still open.
        mfrmProhibitionOrderType.ShowDialog()
    End Sub

    ''' <summary>Opens the edit form on the selected record; its Update reaches ObjectHasChange through ObjectChanged.</summary>
    Protected Overrides Sub EditButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If lvList.SelectedItems.Count = 0 Then Exit Sub
        ' The form edits the manager's own instance for the selected code, so its changes act on
        ' the object the manager holds.
        mobjProhibitionOrderType = mobjProhibitionOrderTypeMgr.Item(lvList.SelectedItems(0).Tag)
        mfrmProhibitionOrderType = New TradEConnectUC.ProhibitionOrderType.frmProhibitionOrderType(mobjProhibitionOrderType)
        mfrmProhibitionOrderType.ShowDialog()
    End Sub
#End Region
End Class
