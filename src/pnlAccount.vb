' Shows user accounts in a list view and lets the user add, edit and delete them, with a timer
' that rebuilds the list on each tick. LoadList fills the rows from the AccountMgr returned by
' GetInstance, and each row's Tag holds the UserID used to look the account up again. Add and edit
' put an Account into the WithEvents field mobjAccount and open its form. That account's
' ObjectChanged event then reaches ObjectHasChange, which appends or rewrites one row. When
' pstrAccountType begins with "GEN", add and delete are disabled or refused.
Imports CalnoRix.Windows.Control.Base
Imports TradEConnectUC
Imports TradEConnectDC
Imports CalnoRix.Utilities

Partial Public Class pnlAccount
    Inherits PaneRight

#Region "Class Variables"
    ''' <summary>
    ''' Because this is WithEvents, the ObjectChanged handler follows whatever Account is held here.
    ''' Assigning a new object in btnAdd_Click or EditButton_Click moves the handler onto it. The
    ''' locals of the same name in DeleteButton_Click, LoadList and ObjectHasChange hide this field,
    ''' so assigning to them does not move the handler.
    ''' </summary>
    Private WithEvents mobjAccount As Account
    ''' <summary>
    ''' Lookup of accounts by UserID for delete, edit and ObjectHasChange. Each LoadList call
    ''' replaces it with GetInstance, so whatever the AccountMgr property set is used only until the
    ''' first load.
    ''' </summary>
    Private mobjAccountMgr As AccountMgr
    ''' <summary>
    ''' Holds the dialog opened by add or edit; each click replaces it with a new form.
    ''' </summary>
    Private WithEvents mfrmAccount As Account.frmAccount
    Private mstrAccountCRNumber As String
    Private mbolItemExisted As Boolean = False
#End Region

#Region "Class Property"
    ''' <summary>
    ''' The parameter has the same name as the field and would hide it, so the setter goes through
    ''' Me to reach the field. Assigning here also moves the WithEvents handler onto the new Value.
    ''' </summary>
    Public WriteOnly Property Account(ByVal mobjAccount As Account) As Account
        Set(ByVal Value As Account)
            Me.mobjAccount = Value
        End Set
    End Property

    ''' <summary>
    ''' The value stored here lasts only until the next LoadList, which overwrites the field with
    ''' GetInstance.
    ''' </summary>
    Public WriteOnly Property AccountMgr(ByVal mobjAccountMgr As AccountMgr) As AccountMgr
        Set(ByVal Value As AccountMgr)
            Me.mobjAccountMgr = Value
        End Set
    End Property

    Public WriteOnly Property AccountCRNumber() As String
        Set(ByVal Value As String)
            mstrAccountCRNumber = Value
        End Set
    End Property
#End Region

#Region "Class Method"
    ''' <summary>
    ''' Sends the context-menu choice through the same method as the Add button, so the two behave
    ''' the same.
    ''' </summary>
    Private Sub AddNewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddNewToolStripMenuItem.Click
        Me.btnAdd_Click(btnAdd, EventArgs.Empty)
    End Sub
    ''' <summary>
    ''' Sends the context-menu choice through EditButton_Click, which does nothing when no row is
    ''' selected.
    ''' </summary>
    Private Sub EditToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditToolStripMenuItem.Click
        Me.EditButton_Click(btnEdit, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Looks up the first selected row's account by its Tag. Deletion is refused when that account
    ''' is the current user, or when pstrAccountType starts with "GEN", for example "GENERAL" gives
    ''' "GEN". Otherwise it asks for confirmation before deleting.
    ''' </summary>
    Protected Overrides Sub DeleteButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim mobjAccount As Account
        Dim dlgMsgBox As DialogResult
        Try
            If lvList.SelectedItems.Count > 0 Then
                mobjAccount = mobjAccountMgr.Item(lvList.SelectedItems(0).Tag)
                ' Or does not short-circuit, so both tests are always evaluated. The comparison
                ' uses only the first three characters of the account type.
                If mobjAccount.UserID = pstrUserID Or Mid(pstrAccountType, 1, 3) = "GEN" Then
                    MessageBox.Show("Access is Denied.", "Delete User Profile", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Else
                    dlgMsgBox = MessageBox.Show("Do you want to delete the '" & mobjAccount.UserID & "' User ID?", "Confirm Delete", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    If dlgMsgBox = DialogResult.Yes Then
                        ' The record is deleted first, then removed from the manager, then from
                        ' the list. If Delete throws, the Catch runs before the manager or the
                        ' list is touched.
                        mobjAccount.Delete()
                        mobjAccountMgr.Remove(mobjAccount.UserID)
                        lvList.SelectedItems(0).Remove()
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("TradEConnect Error: " & ex.Message & " Error has been logged.", "Account Panel")
            ' The CalnoRix log is written only when the Windows user is an administrator. The
            ' database log is always written.
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then CalnoRixExceptionEvent.LogNoPrompt(ex)
            ErrorDatabase.LogException(ex)
        Finally
            ' Clears only the local variable; the WithEvents field keeps its object.
            mobjAccount = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Uses the same path as the Delete button, including the access check and the confirmation.
    ''' </summary>
    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        Me.DeleteButton_Click(btnDelete, EventArgs.Empty)
    End Sub
    Private Sub btnFilters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFilters.Click
    End Sub
    ''' <summary>
    ''' On a right click, the context menu opens at the click position offset by the list's
    ''' DisplayRectangle origin. For example, an origin of (0,0) and a click at (40,12) put the menu
    ''' at (40,12) within lvList.
    ''' </summary>
    Private Sub lvList_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvList.MouseClick
        If lvList.Items.Count = -1 Then Return
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim p As System.Drawing.Point = lvList.DisplayRectangle.Location
            p.X = p.X + e.X
            p.Y = p.Y + e.Y
            ContextMenuStrip1.Show(lvList, p)
        End If
    End Sub
    ''' <summary>
    ''' The timer is stopped while the list is rebuilt so that no other tick runs during the reload.
    ''' LoadList catches its own exceptions, so the Start after it runs even when a load fails.
    ''' </summary>
    Private Sub TmrRefresh_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TmrRefresh.Tick
        TmrRefresh.Stop()
        LoadTitle()
        LoadList()
        TmrRefresh.Start()
    End Sub
    ''' <summary>
    ''' Runs on every refresh and sets the duplicate, print and filter buttons to disabled each
    ''' time. The second caption shows the current pstrUserID and pstrAccountType.
    ''' </summary>
    Public Sub LoadTitle()
        btnDuplicate.Enabled = False
        btnPrint.Enabled = False
        btnFilters.Enabled = False
        PaneCaption1.Caption = "Maintenance - Account Profile"
        PaneCaption2.Caption = "Account Profile |                                                                                                                        Active User : " & pstrUserID & " | Role: " & pstrAccountType
    End Sub
    ''' <summary>
    ''' Rebuilds the whole list from the manager. Columns are added once, then the list is cleared
    ''' and one item is built per manager entry into an array. The array is added in a single batch.
    ''' After that it sets the add and delete buttons for the role, selects the current user's row,
    ''' and starts the refresh timer.
    ''' </summary>
    Public Sub LoadList()
        Dim mAccountItems() As ListViewItem
        Dim mobjAccount As Account
        Dim pitmLoop As DictionaryEntry
        Dim i As Integer
        Dim pintIndex As Integer
        Try
            ' Called on every load, before GetInstance below fetches the manager that the rows are
            ' built from.
            TradEConnectUC.AccountMgr.GetInstanceRefresh()
            Me.lvList.AllowColumnReorder = True
            Me.lvList.Sorting = SortOrder.Ascending
            ' Columns are added only while none exist, so repeated refreshes do not add duplicate
            ' headers.
            If Me.lvList.Columns.Count = 0 Then
                With Me.lvList
                    .Columns.Add("User ID", 100, HorizontalAlignment.Left)
                    .Columns.Add("Name 1", 150, HorizontalAlignment.Left)
                    .Columns.Add("Name 2", 150, HorizontalAlignment.Left)
                    .Columns.Add("Name 3", 150, HorizontalAlignment.Left)
                    .Columns.Add("Address 1", 100, HorizontalAlignment.Left)
                    .Columns.Add("Address 2", 100, HorizontalAlignment.Left)
                    .Columns.Add("Telephone Number", 130, HorizontalAlignment.Left)
                    .Columns.Add("Fax Number", 100, HorizontalAlignment.Left)
                    .Columns.Add("Email", 100, HorizontalAlignment.Left)
                    .Columns.Add("Password Change Date", 160, HorizontalAlignment.Left)
                    .Columns.Add("Role", 100, HorizontalAlignment.Left)
                    .Columns.Add("Department", 100, HorizontalAlignment.Left)
                    .Columns.Add("Nationality", 100, HorizontalAlignment.Left)
                    .Columns.Add("IC Number", 100, HorizontalAlignment.Left)
                    .Columns.Add("Mailbox ID", 100, HorizontalAlignment.Left)
                    .Columns.Add("Registration Date", 100, HorizontalAlignment.Left)
                    .Columns.Add("User Logon Status", 100, HorizontalAlignment.Left)
                    .Columns.Add("User Last Logon DateTime", 100, HorizontalAlignment.Left)
                    .Columns.Add("User Last Logon HostName", 100, HorizontalAlignment.Left)
                    .Columns.Add("User Last Logon HostIP", 100, HorizontalAlignment.Left)
                End With
            End If
            lvList.Items.Clear()
            mobjAccountMgr = TradEConnectUC.AccountMgr.GetInstance

            ' The array has one slot per manager entry. A count of 0 gives ReDim with bound -1, an
            ' empty array, which AddRange accepts.
            ReDim mAccountItems(mobjAccountMgr.Count - 1)

            pintIndex = 0
            ' Each entry is a DictionaryEntry whose Value is the Account. Row order comes from the
            ' list's ascending sort, not from the order of the loop.
            For Each pitmLoop In mobjAccountMgr
                mobjAccount = pitmLoop.Value
                ' The item text goes under the "User ID" column. The Tag holds UserID, the key
                ' that delete, edit and ObjectHasChange use to find the row or the account.
                mAccountItems(pintIndex) = New ListViewItem(mobjAccount.ToString)
                mAccountItems(pintIndex).Tag = mobjAccount.UserID
                ' Sub-item indexes 1 to 19 follow the column order; index 0 is the item text. The
                ' Update branch of ObjectHasChange writes the same indexes, so both must change
                ' together.
                mAccountItems(pintIndex).SubItems.Insert(1, New ListViewItem.ListViewSubItem(Nothing, mobjAccount.Name1))
                mAccountItems(pintIndex).SubItems.Insert(2, New ListViewItem.ListViewSubItem(Nothing, mobjAccount.Name2))
                mAccountItems(pintIndex).SubItems.Insert(3, New ListViewItem.ListViewSubItem(Nothing, mobjAccount.Name3))
                mAccountItems(pintIndex).SubItems.Insert(4, New ListViewItem.ListViewSubItem(Nothing, mobjAccount.Address1))
                mAccountItems(pintIndex).SubItems.Insert(5, New ListViewItem.ListViewSubItem(Nothing, mobjAccount.Address2))
                mAccountItems(pintIndex).SubItems.Insert(6, New ListViewItem.ListViewSubItem(Nothing, mobjAccount.TelephoneNumber))
                mAccountItems(pintIndex).SubItems.Insert(7, New ListViewItem.ListViewSubItem(Nothing, mobjAccount.FaxNumber))
                mAccountItems(pintIndex).SubItems.Insert(8, New ListViewItem.ListViewSubItem(Nothing, mobjAccount.Email))
                ' CalnoRixConstant.MinDate means no date, and it is shown as a single space
                ' instead of a date.
                If mobjAccount.PasswordChangeDate = CalnoRixConstant.MinDate Then
                    mAccountItems(pintIndex).SubItems.Insert(9, New ListViewItem.ListViewSubItem(Nothing, " "))
                Else
                    ' CStr formats the date with the current culture.
                    mAccountItems(pintIndex).SubItems.Insert(9, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjAccount.PasswordChangeDate)))
                End If
                mAccountItems(pintIndex).SubItems.Insert(10, New ListViewItem.ListViewSubItem(Nothing, mobjAccount.Role))
                mAccountItems(pintIndex).SubItems.Insert(11, New ListViewItem.ListViewSubItem(Nothing, mobjAccount.Department))
                mAccountItems(pintIndex).SubItems.Insert(12, New ListViewItem.ListViewSubItem(Nothing, mobjAccount.Nationality))
                mAccountItems(pintIndex).SubItems.Insert(13, New ListViewItem.ListViewSubItem(Nothing, mobjAccount.ICNumber))
                mAccountItems(pintIndex).SubItems.Insert(14, New ListViewItem.ListViewSubItem(Nothing, mobjAccount.MailboxID))
                If mobjAccount.RegistrationDate = CalnoRixConstant.MinDate Then
                    mAccountItems(pintIndex).SubItems.Insert(15, New ListViewItem.ListViewSubItem(Nothing, " "))
                Else
                    mAccountItems(pintIndex).SubItems.Insert(15, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjAccount.RegistrationDate)))
                End If

                ' Status 1 is labelled Active; any other value InActive.
                If mobjAccount.UserLoginStatus = 1 Then
                    mAccountItems(pintIndex).SubItems.Insert(16, New ListViewItem.ListViewSubItem(Nothing, "Active"))
                Else
                    mAccountItems(pintIndex).SubItems.Insert(16, New ListViewItem.ListViewSubItem(Nothing, "InActive"))
                End If
                If mobjAccount.UserLastLoginDateTime = CalnoRixConstant.MinDate Then
                    mAccountItems(pintIndex).SubItems.Insert(17, New ListViewItem.ListViewSubItem(Nothing, " "))
                Else
                    mAccountItems(pintIndex).SubItems.Insert(17, New ListViewItem.ListViewSubItem(Nothing, CStr(mobjAccount.UserLastLoginDateTime)))
                End If
                mAccountItems(pintIndex).SubItems.Insert(18, New ListViewItem.ListViewSubItem(Nothing, mobjAccount.UserLastLoginHostName))
                mAccountItems(pintIndex).SubItems.Insert(19, New ListViewItem.ListViewSubItem(Nothing, mobjAccount.UserLastLoginHostIP))
                pintIndex = pintIndex + 1
            Next

            ' BeginUpdate and EndUpdate hold back repainting while all rows are added at once.
            Me.lvList.BeginUpdate()
            Me.lvList.Items.AddRange(mAccountItems)
            Me.lvList.EndUpdate()

            ' Only the buttons change here; DeleteButton_Click checks the account type again
            ' itself.
            If Mid(pstrAccountType, 1, 3) = "GEN" Then
                Me.btnAdd.Enabled = False
                Me.btnDelete.Enabled = False
            Else
                Me.btnAdd.Enabled = True
                Me.btnDelete.Enabled = True
            End If

            i = 0
            ' The array and the list hold the same items after AddRange, so the list's count
            ' bounds the loop over the array. Only the first row whose Tag equals pstrUserID is
            ' selected.
            For i = 0 To Me.lvList.Items.Count - 1
                If mAccountItems(i).Tag.ToString() = pstrUserID Then
                    mAccountItems(i).Selected = True
                    i = 0
                    Exit For
                End If
            Next

            Me.lvList.Focus()
            ' Starting the timer here means refreshes begin only after the first successful load.
            TmrRefresh.Start()
        Catch ex As Exception
            MessageBox.Show("TradEConnect Error: " & ex.Message & " Error has been logged.", "Account Panel")
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then CalnoRixExceptionEvent.LogNoPrompt(ex)
            ErrorDatabase.LogException(ex)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Handles ObjectChanged from the account being edited. It reloads the record, then appends a
    ''' row on Add or rewrites the matching row on Update. Any other change kind leaves the list as
    ''' it is.
    ''' </summary>
    Public Sub ObjectHasChange(ByVal sender As Object, ByVal e As ChangedEventArgs)
        Dim mobjAccount As Account
        Dim mitmAccount As ListViewItem
        Try
            mobjAccount = CType(sender, Account)
            ' The record is reloaded before any field is read, so the row shows the values just
            ' loaded.
            mobjAccount.LoadRecord()
            Select Case e.Change
                Case ChangedEventArgs.eChange.Add
                    ' Adding to the manager lets later edit and delete calls find the new account
                    ' by its Tag.
                    mobjAccountMgr.Add(mobjAccount)
                    mitmAccount = New ListViewItem(mobjAccount.ToString)
                    mitmAccount.Tag = mobjAccount.UserID
                    mitmAccount.SubItems.Add(mobjAccount.Name1)
                    mitmAccount.SubItems.Add(mobjAccount.Name2)
                    mitmAccount.SubItems.Add(mobjAccount.Name3)
                    mitmAccount.SubItems.Add(mobjAccount.Address1)
                    mitmAccount.SubItems.Add(mobjAccount.Address2)
                    mitmAccount.SubItems.Add(mobjAccount.TelephoneNumber)
                    mitmAccount.SubItems.Add(mobjAccount.FaxNumber)
                    mitmAccount.SubItems.Add(mobjAccount.Email)
                    ' Unlike LoadList, this branch writes dates with CStr and no MinDate blank,
                    ' and writes the login status as its number. The next timer refresh rebuilds
                    ' these rows in LoadList's format.
                    mitmAccount.SubItems.Add(CStr(mobjAccount.PasswordChangeDate))
                    mitmAccount.SubItems.Add(mobjAccount.Role)
                    mitmAccount.SubItems.Add(mobjAccount.Department)
                    mitmAccount.SubItems.Add(mobjAccount.Nationality)
                    mitmAccount.SubItems.Add(mobjAccount.ICNumber)
                    mitmAccount.SubItems.Add(mobjAccount.MailboxID)
                    mitmAccount.SubItems.Add(CStr(mobjAccount.RegistrationDate))
                    mitmAccount.SubItems.Add(CStr(mobjAccount.UserLoginStatus))
                    mitmAccount.SubItems.Add(CStr(mobjAccount.UserLastLoginDateTime))
                    mitmAccount.SubItems.Add(mobjAccount.UserLastLoginHostName)
                    mitmAccount.SubItems.Add(mobjAccount.UserLastLoginHostIP)
                    Me.lvList.Items.Add(mitmAccount)

                Case ChangedEventArgs.eChange.Update
                    ' Scans the rows until the first one whose Tag matches UserID. If no row
                    ' matches, nothing changes.
                    For Each mitmAccount In lvList.Items
                        If Convert.ToString(mitmAccount.Tag) = mobjAccount.UserID Then
                            mitmAccount.SubItems(1).Text = mobjAccount.Name1
                            mitmAccount.SubItems(2).Text = mobjAccount.Name2
                            mitmAccount.SubItems(3).Text = mobjAccount.Name3
                            mitmAccount.SubItems(4).Text = mobjAccount.Address1
                            mitmAccount.SubItems(5).Text = mobjAccount.Address2
                            mitmAccount.SubItems(6).Text = mobjAccount.TelephoneNumber
                            mitmAccount.SubItems(7).Text = mobjAccount.FaxNumber
                            mitmAccount.SubItems(8).Text = mobjAccount.Email
                            ' The date goes through Convert.ToDateTime and then ToString, so it is
                            ' formatted with the current culture like the CStr values.
                            mitmAccount.SubItems(9).Text = Convert.ToDateTime(mobjAccount.PasswordChangeDate).ToString
                            mitmAccount.SubItems(10).Text = mobjAccount.Role
                            mitmAccount.SubItems(11).Text = mobjAccount.Department
                            mitmAccount.SubItems(12).Text = mobjAccount.Nationality
                            mitmAccount.SubItems(13).Text = mobjAccount.ICNumber
                            mitmAccount.SubItems(14).Text = mobjAccount.MailboxID
                            mitmAccount.SubItems(15).Text = Convert.ToDateTime(mobjAccount.RegistrationDate).ToString
                            mitmAccount.SubItems(16).Text = CStr(mobjAccount.UserLoginStatus)
                            mitmAccount.SubItems(17).Text = Convert.ToDateTime(mobjAccount.UserLastLoginDateTime).ToString
                            mitmAccount.SubItems(18).Text = mobjAccount.UserLastLoginHostName
                            mitmAccount.SubItems(19).Text = mobjAccount.UserLastLoginHostIP
                            Exit For
                        End If
                    Next
            End Select
        Catch ex As Exception
            MessageBox.Show("TradEConnect Error: " & ex.Message & " Error has been logged.", "Account Panel")
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then CalnoRixExceptionEvent.LogNoPrompt(ex)
            ErrorDatabase.LogException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Attached through the WithEvents field, so it fires only for the Account that mobjAccount
    ''' currently holds.
    ''' </summary>
    Private Sub mobjAccount_ObjectChanged(ByVal sender As Object, ByVal e As TradEConnectUC.ChangedEventArgs) Handles mobjAccount.ObjectChanged
        ObjectHasChange(sender, e)
    End Sub
#End Region

#Region "Add and Edit"
    ''' <summary>Opens the edit form on a new record; its Save reaches ObjectHasChange through ObjectChanged.</summary>
    Protected Overrides Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        ' The new Account is assigned to the WithEvents field before the form opens, so its
        ' ObjectChanged is already wired when the dialog raises it. ShowDialog blocks until the
        ' form closes.
        mobjAccount = New Account
        mfrmAccount = New Account.frmAccount(mobjAccount)
        mfrmAccount.ShowDialog()
    End Sub

    ''' <summary>Opens the edit form on the selected record; its Update reaches ObjectHasChange through ObjectChanged.</summary>
    Protected Overrides Sub EditButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' With no row selected, the method returns without opening the form.
        If lvList.SelectedItems.Count = 0 Then Exit Sub
        ' Looks up the account by the row's Tag, so the form edits the object held in the manager,
        ' not a copy built from the row text.
        mobjAccount = mobjAccountMgr.Item(lvList.SelectedItems(0).Tag)
        mfrmAccount = New Account.frmAccount(mobjAccount)
        mfrmAccount.ShowDialog()
    End Sub
#End Region
End Class
