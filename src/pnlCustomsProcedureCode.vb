' Maintains a list of customs procedure code records in lvList and keeps it in step with a shared
' manager collection and with edits made in a modal form. LoadTitle sets the captions and calls
' GetInstanceRefresh on the manager type. LoadList then fills the list from GetInstance, giving
' each row a Tag built by joining short code, additional procedure code and procedure code; that
' Tag is the key used to look records up in the manager for edit, duplicate and delete. Add, edit
' and duplicate put a record in the WithEvents field mobjCustomsProcedureCode and open
' frmCustomsProcedureCode on it, and the record's ObjectChanged event then runs ObjectHasChange,
' which adds or refreshes the matching row. The delete, load and change handlers catch exceptions,
' show a message and log them, and rewrite the record total in PaneCaption2 when they succeed.
Imports CustomsProcedureCode
Imports TradEConnectUC
Imports TradEConnectUC.BusinessBase
Imports CalnoRix.Utilities

''' <summary>
''' Overrides the delete, add, edit and duplicate handlers it inherits; the context menu items and
''' the constructor route to these same methods.
''' </summary>
Public Class pnlCustomsProcedureCode

#Region "Button Handler"

    Public Sub New()
        InitializeComponent()
        ' Runs after InitializeComponent, so the buttons exist when their Click events are wired
        ' to the overriding handlers.
        AddHandler btnAdd.Click, AddressOf btnAdd_Click
        AddHandler btnDuplicate.Click, AddressOf btnDuplicate_Click
    End Sub

    ''' <summary>
    ''' Declared WithEvents, so assigning a record here unhooks ObjectChanged from the previous
    ''' record and hooks it to the new one; the CustomsProcedureCode property and the add, edit and
    ''' duplicate handlers all assign it.
    ''' </summary>
    Private WithEvents mobjCustomsProcedureCode As CustomsProcedureCodeLinkHS
    ''' <summary>
    ''' Records keyed by the row Tag; LoadList overwrites whatever the CustomsProcedureCodeMgr
    ''' property set with GetInstance.
    ''' </summary>
    Private mobjCustomsProcedureCodeMgr As CustomsProcedureCodeMgr
    ''' <summary>
    ''' WithEvents so its Closed event can clear this field.
    ''' </summary>
    Private WithEvents mfrmCustomsProcedureCode As frmCustomsProcedureCode
    Private mbolItemExisted As Boolean = False
    ''' <summary>
    ''' Default bar that LoadList drives until MainProgressBar supplies another.
    ''' </summary>
    Private mobjProgressBar As New ProgressBar


    ''' <summary>
    ''' Storing the value moves the ObjectChanged subscription to that record, because the backing
    ''' field is WithEvents.
    ''' </summary>
    Public WriteOnly Property CustomsProcedureCode(ByVal mobjPermitApprovalCode As CustomsProcedureCodeLinkHS) As CustomsProcedureCodeLinkHS
        Set(ByVal Value As CustomsProcedureCodeLinkHS)
            mobjCustomsProcedureCode = Value
        End Set
    End Property

    ''' <summary>
    ''' A manager set here serves the handlers only until LoadList assigns GetInstance over it.
    ''' </summary>
    Public WriteOnly Property CustomsProcedureCodeMgr(ByVal mobjPermitApprovalCodeMgr As CustomsProcedureCodeMgr) As CustomsProcedureCodeMgr
        Set(ByVal Value As CustomsProcedureCodeMgr)
            mobjCustomsProcedureCodeMgr = Value
        End Set
    End Property

    ''' <summary>
    ''' Supplies the bar that LoadList shows, steps once per record and hides.
    ''' </summary>
    Public WriteOnly Property MainProgressBar() As ProgressBar
        Set(ByVal Value As ProgressBar)
            mobjProgressBar = Value
        End Set
    End Property


    ''' <summary>
    ''' Menu commands call the button handlers directly, with the button as sender and
    ''' EventArgs.Empty, so menu and button share one code path.
    ''' </summary>
    Private Sub AddNewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddNewToolStripMenuItem.Click
        btnAdd_Click(btnAdd, System.EventArgs.Empty)
    End Sub

    Private Sub EditToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditToolStripMenuItem.Click
        EditButton_Click(btnEdit, System.EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Works on the first selected row only; with nothing selected it does nothing.
    ''' </summary>
    Protected Overrides Sub DeleteButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If lvList.SelectedItems.Count > 0 Then
                Dim mobjSelectedCustom As CustomsProcedureCodeLinkHS
                Dim strMessage As String
                Dim enumReturnValue As DialogResult

                'retrieve selected Customs Procedure Code
                mobjSelectedCustom = mobjCustomsProcedureCodeMgr.Item(lvList.SelectedItems.Item(0).Tag)
                strMessage = "Do you want to delete the '" + mobjSelectedCustom.CustomsProcedureCode + "' Customs Procedure Code?"

                ' Answering No leaves the record, the manager and the list unchanged.
                enumReturnValue = MessageBox.Show(strMessage, "Confirm Delete", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If enumReturnValue = DialogResult.Yes Then

                    'delete Customs Procedure Code from database and DictionaryBase
                    mobjSelectedCustom.Delete()

                    ' Delete runs first, so if it throws, the catch is reached before the manager
                    ' entry or the row is removed.
                    mobjCustomsProcedureCodeMgr.Remove(lvList.SelectedItems.Item(0).Tag)

                    'remove Listview item
                    lvList.SelectedItems.Item(0).Remove()

                    ' The total is the manager's Count after Remove, so it includes records that
                    ' LoadList gave no row because their short code is blank.
                    Me.PaneCaption2.Caption = "Customs Procedure Code |  " & _
                                          "                                                   " & _
                                          "                                                " & _
                                          "Total Record Found : " & mobjCustomsProcedureCodeMgr.Count
                End If
            End If
        Catch ex As Exception
            ' The user is told first; LogNoPrompt then runs only for users in the Administrator
            ' role, while ErrorDatabase.LogException runs for everyone.
            MessageBox.Show("TradEConnect Error: " & ex.Message & ". Error has been logged", "Customs Procedure Code Panel")

            ' Log the exception into the database.
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then CalnoRixExceptionEvent.LogNoPrompt(ex)
            TradEConnectDC.ErrorDatabase.LogException(ex)
        End Try
    End Sub

    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        DeleteButton_Click(btnDelete, System.EventArgs.Empty)
    End Sub

    Private Sub DuplicateToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DuplicateToolStripMenuItem.Click
        btnDuplicate_Click(btnDuplicate, System.EventArgs.Empty)
    End Sub

    Private Sub btnFilters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFilters.Click
    End Sub

    ''' <summary>
    ''' Right-click opens ContextMenuStrip1, whose items call the add, edit, delete and duplicate
    ''' handlers.
    ''' </summary>
    Private Sub lvList_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvList.MouseClick
        If lvList.Items.Count = -1 Then Return

        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim pntMouse As Point

            ' Offsets the click by the list's DisplayRectangle origin; with the origin at (0,0), a
            ' click at (30,40) shows the menu at (30,40) within lvList.
            pntMouse = lvList.DisplayRectangle.Location
            pntMouse.X += e.X
            pntMouse.Y += e.Y

            ContextMenuStrip1.Show(lvList, pntMouse)
        End If
    End Sub
#End Region

#Region "Public Function"
    ''' <summary>
    ''' Disables Print and Filters, sets both captions and calls GetInstanceRefresh on the same
    ''' manager type that LoadList reads through GetInstance.
    ''' </summary>
    Public Sub LoadTitle()
        btnPrint.Enabled = False
        btnFilters.Enabled = False

        Me.PaneCaption1.Caption = "Maintenance - Customs Procedure Code"
        Me.PaneCaption2.Caption = "Customs Procedure Code"
        TradEConnectUC.CustomsProcedureCodeMgr.GetInstanceRefresh()

    End Sub
    ''' <summary>
    ''' Rebuilds every row from GetInstance in one AddRange, skips records with a blank short code,
    ''' then calls the column 0 click handler and updates the total.
    ''' </summary>
    Public Sub LoadList()

        Dim objColumnClickEventArgs As ColumnClickEventArgs
        Dim objListViewItem() As ListViewItem
        Dim intCounter As Integer
        Dim intCounterDetail As Integer
        ' This local shadows the WithEvents field, so walking the records does not move the
        ' ObjectChanged subscription.
        Dim mobjCustomsProcedureCode As CustomsProcedureCodeLinkHS
        Try
            'Loading list view, add and column header.
            mobjProgressBar.Visible = True
            ' Step 1, with Maximum set to the manager Count below, advances the bar once per
            ' record, skipped ones included.
            mobjProgressBar.Step = 1
            mobjProgressBar.Value = 0
            lvList.AllowColumnReorder = True
            lvList.Sorting = SortOrder.Ascending

            ' Headers are added only on the first load, so a reload reuses them; this column order
            ' must match subitem indexes 1 to 14 here and in ObjectHasChange.
            If lvList.Columns.Count = 0 Then
                With lvList
                    .Columns.Add("Tag", 80, HorizontalAlignment.Left)
                    .Columns.Add("Inhouse/Short Code", 120, HorizontalAlignment.Left)
                    .Columns.Add("AdditionalProcedureCode", 120, HorizontalAlignment.Left)
                    .Columns.Add("CustomsProcedureCode", 120, HorizontalAlignment.Left)
                    .Columns.Add("Description", 400, HorizontalAlignment.Left)
                    .Columns.Add("Processing Code 1", 400, HorizontalAlignment.Left)
                    .Columns.Add("Processing Code 2", 400, HorizontalAlignment.Left)
                    .Columns.Add("Processing Code 3", 400, HorizontalAlignment.Left)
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

            mobjCustomsProcedureCodeMgr = TradEConnectUC.CustomsProcedureCodeMgr.GetInstance

            mobjProgressBar.Maximum = mobjCustomsProcedureCodeMgr.Count
            ' Sized for every record; slots left by skipped records are trimmed after the loop.
            ' With Count 0 the upper bound is -1, which gives an empty array.
            ReDim objListViewItem(mobjCustomsProcedureCodeMgr.Count - 1)
            intCounter = 0
            intCounterDetail = 0

            For Each mobjDictionaryEntry As DictionaryEntry In mobjCustomsProcedureCodeMgr
                mobjCustomsProcedureCode = mobjDictionaryEntry.Value

                ' Len returns 0 for Nothing, so records whose short code is missing, empty or all
                ' spaces get no row.
                If Len(Trim(mobjCustomsProcedureCode.InhouseShortCode)) = 0 Then
                Else
                    objListViewItem(intCounter) = New ListViewItem(mobjCustomsProcedureCode.ToString)
                    ' Joins the three codes with no separator, so AB, 1 and 40 give AB140; this
                    ' string is the key passed to the manager's Item and Remove and matched in
                    ' ObjectHasChange.
                    objListViewItem(intCounter).Tag = mobjCustomsProcedureCode.InhouseShortCode & mobjCustomsProcedureCode.AdditionalProcedureCode & mobjCustomsProcedureCode.CustomsProcedureCode
                    ' A new item's SubItems(0) is its own text, so inserting at 1, 2, 3 and so on,
                    ' in order, puts each value under the header with the same index.
                    objListViewItem(intCounter).SubItems.Insert(1, New ListViewItem.ListViewSubItem(Nothing, mobjCustomsProcedureCode.InhouseShortCode))
                    objListViewItem(intCounter).SubItems.Insert(2, New ListViewItem.ListViewSubItem(Nothing, mobjCustomsProcedureCode.AdditionalProcedureCode))
                    objListViewItem(intCounter).SubItems.Insert(3, New ListViewItem.ListViewSubItem(Nothing, mobjCustomsProcedureCode.CustomsProcedureCode))
                    objListViewItem(intCounter).SubItems.Insert(4, New ListViewItem.ListViewSubItem(Nothing, mobjCustomsProcedureCode.Description))
                    ' intCounterDetail stays 0, so only the first processing-code link fills
                    ' columns 5 to 7; with no links they get empty strings so the later indexes
                    ' stay aligned.
                    If mobjCustomsProcedureCode.CustomsProcessingCodeLinkHSs.Count > 0 Then
                        objListViewItem(intCounter).SubItems.Insert(5, New ListViewItem.ListViewSubItem(Nothing, mobjCustomsProcedureCode.CustomsProcessingCodeLinkHSs(intCounterDetail).ProcessingCodeOne))
                        objListViewItem(intCounter).SubItems.Insert(6, New ListViewItem.ListViewSubItem(Nothing, mobjCustomsProcedureCode.CustomsProcessingCodeLinkHSs(intCounterDetail).ProcessingCodeTwo))
                        objListViewItem(intCounter).SubItems.Insert(7, New ListViewItem.ListViewSubItem(Nothing, mobjCustomsProcedureCode.CustomsProcessingCodeLinkHSs(intCounterDetail).ProcessingCodeThree))
                    Else
                        objListViewItem(intCounter).SubItems.Insert(5, New ListViewItem.ListViewSubItem(Nothing, ""))
                        objListViewItem(intCounter).SubItems.Insert(6, New ListViewItem.ListViewSubItem(Nothing, ""))
                        objListViewItem(intCounter).SubItems.Insert(7, New ListViewItem.ListViewSubItem(Nothing, ""))
                    End If
                    objListViewItem(intCounter).SubItems.Insert(8, New ListViewItem.ListViewSubItem(Nothing, mobjCustomsProcedureCode.ReleaseNumber))
                    objListViewItem(intCounter).SubItems.Insert(9, New ListViewItem.ListViewSubItem(Nothing, mobjCustomsProcedureCode.ReleaseDate))
                    objListViewItem(intCounter).SubItems.Insert(10, New ListViewItem.ListViewSubItem(Nothing, mobjCustomsProcedureCode.PreviousReleaseNumber))
                    objListViewItem(intCounter).SubItems.Insert(11, New ListViewItem.ListViewSubItem(Nothing, mobjCustomsProcedureCode.PreviousReleaseDate))
                    objListViewItem(intCounter).SubItems.Insert(12, New ListViewItem.ListViewSubItem(Nothing, mobjCustomsProcedureCode.ReferenceID))
                    objListViewItem(intCounter).SubItems.Insert(13, New ListViewItem.ListViewSubItem(Nothing, mobjCustomsProcedureCode.EffectiveDate))
                    objListViewItem(intCounter).SubItems.Insert(14, New ListViewItem.ListViewSubItem(Nothing, mobjCustomsProcedureCode.ExpiryDate))

                    intCounter += 1
                End If
                ' Steps for skipped records too, so the bar ends at Maximum.
                mobjProgressBar.PerformStep()

            Next
            'drop the unused slots of skipped entries
            ReDim Preserve objListViewItem(intCounter - 1)

            ' After trimming, 5 records with 2 blank short codes give intCounter 3, and slots 0 to
            ' 4 shrink to 0 to 2. BeginUpdate and EndUpdate hold off redrawing while the batch
            ' goes in.
            lvList.BeginUpdate()

            'for better performance, add items all in once instead
            'of one by one.

            lvList.Items.AddRange(objListViewItem)

            lvList.EndUpdate()

            ' Calls lvList_ColumnClick as if header 0 had been clicked, once all rows are in
            ' place.
            objColumnClickEventArgs = New ColumnClickEventArgs(0)
            lvList_ColumnClick(lvList, objColumnClickEventArgs)
            mobjProgressBar.Visible = False
            lvList.Focus()

            Me.PaneCaption2.Caption = "Customs Procedure Code |  " & _
                                      "                                                   " & _
                                      "                                                " & _
                                      "Total Record Found : " & mobjCustomsProcedureCodeMgr.Count


        Catch ex As Exception
            ' Hides the bar so a failed load does not leave it showing.
            mobjProgressBar.Visible = False
            MessageBox.Show("TradEConnect Error: " & ex.Message & ". Error has been logged", "Customs Procedure Code")

            ' Log the exception into the database.
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then CalnoRixExceptionEvent.LogNoPrompt(ex)
            TradEConnectDC.ErrorDatabase.LogException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' clnAdd adds the record to the manager and appends a row; clnUpdate rewrites the row whose
    ''' Tag matches; any other Change value only refreshes the caption.
    ''' </summary>
    Public Sub ObjectHasChange(ByVal sender As Object, ByVal e As TradEConnectUC.ChangedEventArgs)
        Try
            Dim mobjCustomsProcedureCode As CustomsProcedureCodeLinkHS
            Dim objListItem As ListViewItem
            Dim intCounter As Integer
            ' Converts sender implicitly from Object; intCounter stays 0 and is used only as the
            ' index of the first processing-code link.
            mobjCustomsProcedureCode = sender
            intCounter = 0

            Select Case e.Change
                Case ChangedEventArgs.eChange.clnAdd
                    ' The manager gets the record before the caption is rewritten, so the total
                    ' already counts it. Unlike LoadList, a blank short code is not skipped here,
                    ' and SubItems.Add appends in the same column order that LoadList inserts.
                    mobjCustomsProcedureCodeMgr.Add(mobjCustomsProcedureCode)
                    objListItem = New ListViewItem(mobjCustomsProcedureCode.ToString)
                    objListItem.Tag = mobjCustomsProcedureCode.InhouseShortCode & mobjCustomsProcedureCode.AdditionalProcedureCode & mobjCustomsProcedureCode.CustomsProcedureCode
                    objListItem.SubItems.Add(mobjCustomsProcedureCode.InhouseShortCode)
                    objListItem.SubItems.Add(mobjCustomsProcedureCode.AdditionalProcedureCode)
                    objListItem.SubItems.Add(mobjCustomsProcedureCode.CustomsProcedureCode)
                    objListItem.SubItems.Add(mobjCustomsProcedureCode.Description)
                    If mobjCustomsProcedureCode.CustomsProcessingCodeLinkHSs.Count > 0 Then
                        objListItem.SubItems.Add(mobjCustomsProcedureCode.CustomsProcessingCodeLinkHSs(intCounter).ProcessingCodeOne)
                        objListItem.SubItems.Add(mobjCustomsProcedureCode.CustomsProcessingCodeLinkHSs(intCounter).ProcessingCodeTwo)
                        objListItem.SubItems.Add(mobjCustomsProcedureCode.CustomsProcessingCodeLinkHSs(intCounter).ProcessingCodeThree)
                    Else
                        objListItem.SubItems.Add("")
                        objListItem.SubItems.Add("")
                        objListItem.SubItems.Add("")
                    End If
                    objListItem.SubItems.Add(mobjCustomsProcedureCode.ReleaseNumber)
                    objListItem.SubItems.Add(mobjCustomsProcedureCode.ReleaseDate)
                    objListItem.SubItems.Add(mobjCustomsProcedureCode.PreviousReleaseNumber)
                    objListItem.SubItems.Add(mobjCustomsProcedureCode.PreviousReleaseDate)
                    objListItem.SubItems.Add(mobjCustomsProcedureCode.ReferenceID)
                    objListItem.SubItems.Add(mobjCustomsProcedureCode.EffectiveDate)
                    objListItem.SubItems.Add(mobjCustomsProcedureCode.ExpiryDate)
                    lvList.Items.Add(objListItem)

                Case ChangedEventArgs.eChange.clnUpdate
                    'retrieve the ID to update in the listview
                    For Each objListItem In lvList.Items
                        ' The Tag is not rewritten on update, so a row is found only if the three
                        ' codes still join to the string it was built with; with no match no row
                        ' changes, and Exit For stops at the first match.
                        If Convert.ToString(objListItem.Tag) = mobjCustomsProcedureCode.InhouseShortCode + mobjCustomsProcedureCode.AdditionalProcedureCode + mobjCustomsProcedureCode.CustomsProcedureCode Then
                            objListItem.SubItems(1).Text = mobjCustomsProcedureCode.InhouseShortCode
                            objListItem.SubItems(2).Text = mobjCustomsProcedureCode.AdditionalProcedureCode
                            objListItem.SubItems(3).Text = mobjCustomsProcedureCode.CustomsProcedureCode
                            objListItem.SubItems(4).Text = mobjCustomsProcedureCode.Description
                            If mobjCustomsProcedureCode.CustomsProcessingCodeLinkHSs.Count > 0 Then
                                objListItem.SubItems(5).Text = mobjCustomsProcedureCode.CustomsProcessingCodeLinkHSs(intCounter).ProcessingCodeOne
                                objListItem.SubItems(6).Text = mobjCustomsProcedureCode.CustomsProcessingCodeLinkHSs(intCounter).ProcessingCodeTwo
                                objListItem.SubItems(7).Text = mobjCustomsProcedureCode.CustomsProcessingCodeLinkHSs(intCounter).ProcessingCodeThree
                            Else
                                objListItem.SubItems(5).Text = ""
                                objListItem.SubItems(6).Text = ""
                                objListItem.SubItems(7).Text = ""
                            End If
                            objListItem.SubItems(8).Text = mobjCustomsProcedureCode.ReleaseNumber
                            objListItem.SubItems(9).Text = mobjCustomsProcedureCode.ReleaseDate
                            objListItem.SubItems(10).Text = mobjCustomsProcedureCode.PreviousReleaseNumber
                            objListItem.SubItems(11).Text = mobjCustomsProcedureCode.PreviousReleaseDate
                            objListItem.SubItems(12).Text = mobjCustomsProcedureCode.ReferenceID
                            objListItem.SubItems(13).Text = mobjCustomsProcedureCode.EffectiveDate
                            objListItem.SubItems(14).Text = mobjCustomsProcedureCode.ExpiryDate
                            Exit For
                        End If
                    Next
            End Select
            Me.PaneCaption2.Caption = "Customs Procedure Code |  " & _
                                     "                                                   " & _
                                     "                                                " & _
                                     "Total Record Found : " & mobjCustomsProcedureCodeMgr.Count

        Catch ex As Exception
            ' Every failure here, including a sender that is not a CustomsProcedureCodeLinkHS,
            ' sets this flag, shows a message and logs the error. The caption is not refreshed.
            mbolItemExisted = True
            MessageBox.Show("TradEConnect Error: " & ex.Message & ". Error has been logged", "Customs Procedure Code")

            ' Log the exception into the database.
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then CalnoRixExceptionEvent.LogNoPrompt(ex)
            TradEConnectDC.ErrorDatabase.LogException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Dropping the reference means the next add, edit or duplicate builds a fresh form.
    ''' </summary>
    Private Sub mfrmCustomsProcedureCode_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles mfrmCustomsProcedureCode.Closed
        mfrmCustomsProcedureCode = Nothing
    End Sub

    ''' <summary>
    ''' Handles ObjectChanged of whichever record mobjCustomsProcedureCode holds at the time, not an
    ''' event of the form.
    ''' </summary>
    Private Sub mfrmCustomsProcedureCode_ObjectChanged(ByVal sender As Object, ByVal e As TradEConnectUC.ChangedEventArgs) Handles mobjCustomsProcedureCode.ObjectChanged
        ObjectHasChange(sender, e)
    End Sub

#End Region

#Region "Add and Edit"
    ''' <summary>Opens the edit form on a new record; its Save reaches ObjectHasChange through ObjectChanged.</summary>
    Protected Overrides Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Hooks this record's ObjectChanged before the form receives it; ShowDialog blocks until
        ' the form closes.
        mobjCustomsProcedureCode = New CustomsProcedureCodeLinkHS
        mfrmCustomsProcedureCode = New frmCustomsProcedureCode(mobjCustomsProcedureCode)
        mfrmCustomsProcedureCode.ShowDialog()
    End Sub

    ''' <summary>Opens the edit form on the selected record; its Update reaches ObjectHasChange through ObjectChanged.</summary>
    Protected Overrides Sub EditButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' With no selection nothing opens; otherwise the first selected row's Tag picks the record
        ' from the manager.
        If lvList.SelectedItems.Count = 0 Then Exit Sub
        mobjCustomsProcedureCode = mobjCustomsProcedureCodeMgr.Item(lvList.SelectedItems(0).Tag)
        mfrmCustomsProcedureCode = New frmCustomsProcedureCode(mobjCustomsProcedureCode)
        mfrmCustomsProcedureCode.ShowDialog()
    End Sub

    ''' <summary>Opens the edit form on a new record filled from the selected one; saved, it is a new row.</summary>
    Protected Overrides Sub btnDuplicate_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If lvList.SelectedItems.Count = 0 Then Exit Sub
        ' The field now holds the copy, so while the form is open only the copy's ObjectChanged is
        ' handled and the selected record is no longer subscribed.
        mobjCustomsProcedureCode = mobjCustomsProcedureCodeMgr.Item(lvList.SelectedItems(0).Tag).Duplicate()
        mfrmCustomsProcedureCode = New frmCustomsProcedureCode(mobjCustomsProcedureCode)
        mfrmCustomsProcedureCode.ShowDialog()
    End Sub
#End Region
End Class
