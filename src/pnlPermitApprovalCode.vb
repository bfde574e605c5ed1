' Shows the permit approval codes as a two-column list inside a right-hand pane and lets the user
' add, edit or delete them through buttons and a right-click menu. LoadTitle refreshes the manager
' singleton and LoadList then fills the list from it, keying every row by its permit code in Tag.
' Delete and edit look records up in the manager by that Tag, so LoadList (or the
' PermitApprovalCodeMgr property) must have set the manager first. Add and edit put the record
' into a WithEvents field and open a modal form. The record's ObjectChanged event then reaches
' ObjectHasChange, which updates the manager, the rows and the record count in the caption.
Imports CalnoRix.Windows.Control.Base
Imports TradEConnectUC
Imports TradEConnectDC

Public Class pnlPermitApprovalCode
  Inherits PaneRight
#Region " Property Defines "
  Private WithEvents mobjPermitApprovalCode As TradEConnectUC.PermitApprovalCode
  Private mobjPermitApprovalCodeMgr As TradEConnectUC.PermitApprovalCodeMgr
  ''' <summary>
  ''' Because the field is WithEvents, assigning it through this setter moves the ObjectChanged
  ''' subscription to the new object. The property's own parameter is not read by the setter.
  ''' </summary>
  Public WriteOnly Property PermitApprovalCode(ByVal mobjPermitApprovalCode As TradEConnectUC.PermitApprovalCode) As TradEConnectUC.PermitApprovalCode
    Set(ByVal Value As TradEConnectUC.PermitApprovalCode)
      Me.mobjPermitApprovalCode = Value
    End Set
  End Property
#End Region
#Region " Define form "
  Private WithEvents mfrmPermitApprovalCode As PermitApprovalCode.frmPermitApprovalCode
  Private mbolItemExisted As Boolean = False
  ''' <summary>
  ''' Used by LoadList until MainProgressBar supplies the application's own bar.
  ''' </summary>
  Private mobjProgressBar As New ProgressBar
  'Property
  Public WriteOnly Property PermitApprovalCodeMgr(ByVal mobjPermitApprovalCodeMgr As TradEConnectUC.PermitApprovalCodeMgr) As TradEConnectUC.PermitApprovalCodeMgr
    Set(ByVal Value As TradEConnectUC.PermitApprovalCodeMgr)
      Me.mobjPermitApprovalCodeMgr = Value
    End Set
  End Property
  Public WriteOnly Property MainProgressBar() As ProgressBar
    Set(ByVal Value As ProgressBar)
      mobjProgressBar = Value
    End Set
  End Property
#End Region
  Public Sub New()
    InitializeComponent()
    ' The overridden btnAdd_Click below has no Handles clause, so the add button is wired here.
    AddHandler btnAdd.Click, AddressOf btnAdd_Click
  End Sub
  Private Sub AddNewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddNewToolStripMenuItem.Click
    btnAdd_Click(btnAdd, EventArgs.Empty)
  End Sub
  Private Sub EditToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditToolStripMenuItem.Click
    Me.EditButton_Click(btnEdit, EventArgs.Empty)
  End Sub
  ''' <summary>
  ''' The record is deleted before it is removed from the manager and the list. If Delete throws,
  ''' control jumps to the Catch and the manager and rows stay as they were.
  ''' </summary>
  Protected Overrides Sub DeleteButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    'Delete Permit Approval Code
    Try
      Dim intRemove As DialogResult
      Dim mobjPermitApprovalCode As TradEConnectUC.PermitApprovalCode
      If lvList.SelectedItems.Count > 0 Then
        mobjPermitApprovalCode = mobjPermitApprovalCodeMgr.Item(lvList.SelectedItems(0).Tag)
        intRemove = MessageBox.Show("Do you want to delete the '" & mobjPermitApprovalCode.CASCPermitCode & "' Permit Code?", "Confirm Delete", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If intRemove = Windows.Forms.DialogResult.Yes Then
          mobjPermitApprovalCode.Delete()
          ' The manager is keyed by permit code, the same value each row keeps in Tag.
          mobjPermitApprovalCodeMgr.Remove(mobjPermitApprovalCode.CASCPermitCode)
          lvList.SelectedItems(0).Remove()
          PaneCaption2.Caption = "Permit Approval Code |                                                                                                   " & _
                                                      "Total Record Found : " & mobjPermitApprovalCodeMgr.Count
        End If
      End If
    Catch exErr As Exception
      MessageBox.Show("TradEConnect Error: " & exErr.Message & ". Error has been logged", "Permit Approval Code Panel")
      ' Only administrators get the local exception log, but every error goes to the error
      ' database.
      If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then CalnoRix.Utilities.CalnoRixExceptionEvent.LogNoPrompt(exErr)
      TradEConnectDC.ErrorDatabase.LogException(exErr)
    End Try
  End Sub
  Private Sub DeleteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
    Me.DeleteButton_Click(btnDelete, EventArgs.Empty)
  End Sub
  Private Sub btnFilters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFilters.Click
  End Sub
  Private Sub lvList_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvList.MouseClick
    Dim p As Point
    If lvList.Items.Count = -1 Then Exit Sub
    If e.Button = Windows.Forms.MouseButtons.Right Then
      ' The click point is offset by the list's display rectangle, and the menu is shown relative
      ' to the list.
      p = lvList.DisplayRectangle.Location
      p.X = p.X + e.X
      p.Y = p.Y + e.Y
      Me.ContextMenuStrip1.Show(lvList, p)
    End If
  End Sub
  Public Sub LoadTitle()
    btnPrint.Enabled = False
    btnDuplicate.Enabled = False
    btnFilters.Enabled = False
    PaneCaption1.Caption = "Maintenance - Permit Approval Code"
    PaneCaption2.Caption = "Permit Approval Code"
    ' Refreshes the manager singleton, which LoadList's GetInstance then returns.
    TradEConnectUC.PermitApprovalCodeMgr.GetInstanceRefresh()
  End Sub

  Public Sub LoadList()
    'List all items into a listview
    Try
      mobjProgressBar.Visible = True
      mobjProgressBar.Step = 1
      mobjProgressBar.Value = 0
      lvList.AllowColumnReorder = True
      lvList.Sorting = SortOrder.Ascending

      'Initialize the Columns if it has none
      With lvList
        If .Columns.Count = 0 Then
          .Columns.Add("Permit Code", 80, HorizontalAlignment.Left)
          .Columns.Add("Permit Condition", 400, HorizontalAlignment.Left)
        End If
      End With

      ' Rows are rebuilt from scratch, so calling LoadList again does not duplicate entries.
      lvList.Items.Clear()
      mobjPermitApprovalCodeMgr = TradEConnectUC.PermitApprovalCodeMgr.GetInstance
      Dim lCount As Integer
      Dim de As DictionaryEntry
      Dim mobjPermitApprovalCode As TradEConnectUC.PermitApprovalCode
      mobjProgressBar.Maximum = mobjPermitApprovalCodeMgr.Count
      ' The array size matches the manager's count. For example, three codes give indices 0 to 2,
      ' a progress maximum of 3 and three PerformStep calls. With no codes, the upper bound is -1
      ' and the array is empty.
      Dim llviItems(mobjPermitApprovalCodeMgr.Count - 1) As ListViewItem
      lCount = 0
      For Each de In mobjPermitApprovalCodeMgr
        mobjPermitApprovalCode = de.Value
        ' The first column shows the record's ToString, while Tag holds the permit code used for
        ' lookups and for matching updates.
        llviItems(lCount) = New ListViewItem(mobjPermitApprovalCode.ToString)
        llviItems(lCount).Tag = mobjPermitApprovalCode.CASCPermitCode
        ' Index 0 is the item's own text, so inserting at 1 makes the condition the second column.
        llviItems(lCount).SubItems.Insert(1, New ListViewItem.ListViewSubItem(Nothing, mobjPermitApprovalCode.CASCPermitCondition))

        lCount = lCount + 1
        mobjProgressBar.PerformStep()
      Next

      ' Adding all rows in one batched AddRange avoids a repaint per row.
      lvList.BeginUpdate()
      lvList.Items.AddRange(llviItems)
      lvList.EndUpdate()
      ' Calls the column-click handler as if the first header had been clicked.
      Dim cea As New System.Windows.Forms.ColumnClickEventArgs(0)
      lvList_ColumnClick(lvList, cea)
      mobjProgressBar.Visible = False
      lvList.Focus()
      PaneCaption2.Caption = "Permit Approval Code |                                                                                                   " & _
                                                      "Total Record Found : " & mobjPermitApprovalCodeMgr.Count
    Catch exErr As Exception
      mobjProgressBar.Visible = False
      MessageBox.Show("TradEConnect Error: " & exErr.Message & ". Error has been logged", "Permit Approval Code Panel")
      If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then CalnoRix.Utilities.CalnoRixExceptionEvent.LogNoPrompt(exErr)
      TradEConnectDC.ErrorDatabase.LogException(exErr)
    Finally
    End Try
  End Sub
  ''' <summary>
  ''' On Added, the record is put into the manager and a row is appended. On Updated, the row with
  ''' the matching Tag gets only its condition column rewritten, so its first column keeps the old
  ''' text. Other change kinds just refresh the caption. Removal is handled by DeleteButton_Click
  ''' instead.
  ''' </summary>
  Public Sub ObjectHasChange(ByVal sender As Object, ByVal e As TradEConnectUC.ChangedEventArgs)

    Try
      Dim lvlItem As ListViewItem
      Dim mobjPermitApprovalCode As TradEConnectUC.PermitApprovalCode
      mobjPermitApprovalCode = CType(sender, TradEConnectUC.PermitApprovalCode)
      Select Case e.Change
        Case TradEConnectUC.ChangedEventArgs.eChange.Added
          mobjPermitApprovalCodeMgr.Add(mobjPermitApprovalCode)
          lvlItem = New ListViewItem(mobjPermitApprovalCode.ToString)
          lvlItem.Tag = mobjPermitApprovalCode.CASCPermitCode
          lvlItem.SubItems.Add(mobjPermitApprovalCode.CASCPermitCondition)
          lvList.Items.Add(lvlItem)
        Case TradEConnectUC.ChangedEventArgs.eChange.Updated
          For Each lvlItem In lvList.Items
            ' Tag is converted to a string so it can be compared with the permit code.
            If Convert.ToString(lvlItem.Tag) = mobjPermitApprovalCode.CASCPermitCode Then
              lvlItem.SubItems(1).Text = mobjPermitApprovalCode.CASCPermitCondition
              Exit For
            End If
          Next
      End Select

      ' Sorting stays Ascending, under which the list view places added items in order.
      lvList.AllowColumnReorder = True
      lvList.Sorting = SortOrder.Ascending
      PaneCaption2.Caption = "Permit Approval Code |                                                                                                   " & _
                                                      "Total Record Found : " & mobjPermitApprovalCodeMgr.Count
    Catch exErr As Exception
      ' A failure here sets the flag, shows a message and logs the error.
      mbolItemExisted = True
      MessageBox.Show("TradEConnect Error: " & exErr.Message & ". Error has been logged", "Permit Approval Code Panel")
      If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then CalnoRix.Utilities.CalnoRixExceptionEvent.LogNoPrompt(exErr)
      TradEConnectDC.ErrorDatabase.LogException(exErr)
    End Try
  End Sub
  Private Sub mfrmPermitApprovalCode_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles mfrmPermitApprovalCode.Closed
    ' Dropping the reference lets the next add or edit create a fresh form.
    mfrmPermitApprovalCode = Nothing
  End Sub
  Private Sub mobjPermitApprovalCode_ObjectChanged(ByVal sender As Object, ByVal e As TradEConnectUC.ChangedEventArgs) Handles mobjPermitApprovalCode.ObjectChanged
    ' Forwards events from whichever record the WithEvents field currently holds.
    ObjectHasChange(sender, e)
  End Sub
#Region "Add and Edit"
  ''' <summary>Opens the edit form on a new record; its Save reaches ObjectHasChange through ObjectChanged.</summary>
  Protected Overrides Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    ' The new record goes into the WithEvents field before the form opens, so its ObjectChanged
    ' event is handled from the start. ShowDialog blocks until the form closes.
    mobjPermitApprovalCode = New TradEConnectUC.PermitApprovalCode
    mfrmPermitApprovalCode = New PermitApprovalCode.frmPermitApprovalCode(mobjPermitApprovalCode)
    mfrmPermitApprovalCode.ShowDialog()
  End Sub

  ''' <summary>Opens the edit form on the selected record; its Update reaches ObjectHasChange through ObjectChanged.</summary>
  Protected Overrides Sub EditButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    If lvList.SelectedItems.Count = 0 Then Exit Sub
    ' Fetches the record by the row's Tag. Storing it in the WithEvents field routes its change
    ' events to ObjectHasChange.
    mobjPermitApprovalCode = mobjPermitApprovalCodeMgr.Item(lvList.SelectedItems(0).Tag)
    mfrmPermitApprovalCode = New PermitApprovalCode.frmPermitApprovalCode(mobjPermitApprovalCode)
    mfrmPermitApprovalCode.ShowDialog()
  End Sub
#End Region
End Class
