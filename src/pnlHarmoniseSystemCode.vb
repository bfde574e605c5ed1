' A maintenance pane that lists harmonised system code records in a list view, one row per record,
' with the record's in-house short code stored in the row's Tag. LoadList builds the columns and
' rows from the shared manager instance. Add, Edit and Duplicate open a modal edit form on a
' record held in a WithEvents field, and that record's ObjectChanged event flows into
' ObjectHasChange, which adds or refreshes a row. Delete removes the record, its manager entry and
' its row, and the export path writes the list to a CSV file. The row Tag, the manager key and the
' column order must stay in step across LoadList, ObjectHasChange, the delete and edit handlers
' and the export.
Imports TradEConnectUC

Public Class pnlHarmoniseSystemCode

    Inherits CalnoRix.Windows.Control.Base.PaneRight

    ''' <summary>
    ''' The record the edit form is working on. Because it is WithEvents, its ObjectChanged event is
    ''' handled by mobjHarmoniseSystemCode_ObjectChanged, and each assignment in Add, Edit or
    ''' Duplicate moves that subscription to the newly assigned record.
    ''' </summary>
    Private WithEvents mobjHarmoniseSystemCode As TradEConnectUC.HarmoniseSystemCode
    ''' <summary>
    ''' DeleteButton_Click and LoadList reassign this from GetInstance, while EditButton_Click,
    ''' btnDuplicate_Click and ObjectHasChange use it as it stands, so those three rely on it having
    ''' been set already, either by LoadList, by Delete or through the HarmoniseSystemCodeMgr
    ''' property.
    ''' </summary>
    Dim mobjHarmoniseSystemCodeMgr As HarmoniseSystemCodeMgr
    Private WithEvents mobjCASCProduct As CASCProduct
    ''' <summary>
    ''' Held WithEvents so that the form's Closed event reaches mfrmHarmoniseSystemCode_Closed,
    ''' which clears this field.
    ''' </summary>
    Private WithEvents mfrmHarmoniseSystemCode As HarmoniseSystemCode.frmHarmoniseSystemCode
    Dim mbolItemExisted As Boolean = False
    ''' <summary>
    ''' A standalone bar until MainProgressBar hands in the host's bar; LoadList shows, steps and
    ''' hides whichever bar is held here.
    ''' </summary>
    Dim mobjProgressBar As New ProgressBar
    Dim mbolHarmoniseSystemState As Boolean

    Public Sub New()
        InitializeComponent()
        ' Routes the Add and Duplicate button clicks to this pane's overrides of btnAdd_Click and
        ' btnDuplicate_Click, so that the buttons and their menu items run the same code.
        AddHandler btnAdd.Click, AddressOf btnAdd_Click
        AddHandler btnDuplicate.Click, AddressOf btnDuplicate_Click
    End Sub

    ''' <summary>
    ''' The setter stores Value in the manager field. LoadList and DeleteButton_Click later
    ''' overwrite that field with GetInstance.
    ''' </summary>
    Public WriteOnly Property HarmoniseSystemCodeMgr(ByVal mobjHarmoniseSystemCodeMgr As TradEConnectUC.HarmoniseSystemCodeMgr) As TradEConnectUC.HarmoniseSystemCodeMgr
        Set(ByVal Value As TradEConnectUC.HarmoniseSystemCodeMgr)
            Me.mobjHarmoniseSystemCodeMgr = Value
        End Set
    End Property
    ''' <summary>
    ''' Storing the record in the WithEvents field hooks its ObjectChanged event, so that changes to
    ''' the record reach ObjectHasChange.
    ''' </summary>
    Public WriteOnly Property HarmoniseSystemCode(ByVal mobjHarmoniseSystemCode As TradEConnectUC.HarmoniseSystemCode) As TradEConnectUC.HarmoniseSystemCode
        Set(ByVal Value As TradEConnectUC.HarmoniseSystemCode)
            Me.mobjHarmoniseSystemCode = Value
        End Set
    End Property

    ''' <summary>
    ''' The menu items call the button handlers directly, so each action behaves the same from the
    ''' context menu as from the toolbar.
    ''' </summary>
    Private Sub AddNewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddNewToolStripMenuItem.Click
        btnAdd_Click(btnAdd, EventArgs.Empty)
    End Sub

    Private Sub EditToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditToolStripMenuItem.Click
        EditButton_Click(btnEdit, EventArgs.Empty)
    End Sub


    ''' <summary>
    ''' Acts only on the first selected row, even when several rows are selected. The row's Tag is
    ''' the key for the manager lookup, the Delete call and the Remove call.
    ''' </summary>
    Protected Overrides Sub DeleteButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If lvList.SelectedItems.Count > 0 Then

                mobjHarmoniseSystemCodeMgr = TradEConnectUC.HarmoniseSystemCodeMgr.GetInstance
                Dim mResult As DialogResult
                ' A local variable is used, so the WithEvents field and its event subscription are
                ' left as they were.
                Dim mobjHarmoniseSystemCode As TradEConnectUC.HarmoniseSystemCode = mobjHarmoniseSystemCodeMgr.Item(lvList.SelectedItems(0).Tag)
                mResult = MessageBox.Show("Do you want to delete the '" & mobjHarmoniseSystemCode.InhouseShortCode & "' HS Code?", _
                                          "Confirm Delete", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

                If mResult = Windows.Forms.DialogResult.Yes Then
                    ' The record is deleted before the manager entry and the row are removed. If
                    ' Delete throws, the catch runs and the entry and the row both stay, so the
                    ' list still matches the manager.
                    mobjHarmoniseSystemCode.Delete()
                    mobjHarmoniseSystemCodeMgr.Remove(lvList.SelectedItems(0).Tag)
                    lvList.SelectedItems(0).Remove()

                    ' The total is the manager's Count after the removal. That Count includes
                    ' entries that LoadList left out for having a blank short code, so it can be
                    ' larger than the number of rows shown.
                    PaneCaption2.Caption = "Harmonise System Code |                                                                                                   Total Record Found : " & mobjHarmoniseSystemCodeMgr.Count
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("TradEConnect Error: " & ex.Message & ". Error has been logged", "Harmonise System Code Panel")
            ' The CalnoRix log is written only when the user is in the Administrator role. The
            ' error database log is always written.
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then CalnoRix.Utilities.CalnoRixExceptionEvent.LogNoPrompt(ex)
            TradEConnectDC.ErrorDatabase.LogException(ex)
        End Try
    End Sub

    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        DeleteButton_Click(btnDelete, EventArgs.Empty)
    End Sub


    ''' <summary>
    ''' Calling the handler directly does not check Enabled, so the menu item still exports after
    ''' LoadTitle has disabled this button.
    ''' </summary>
    Private Sub btnFilters_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFilters.Click
        TestExportToCSV()
    End Sub

    Private Sub ExportToToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportToToolStripMenuItem.Click
        btnFilters_Click(btnFilters, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Writes a header line and then one line per item. Each value is wrapped in double quotes,
    ''' with any embedded quote doubled, and is followed by a comma, so every line ends with a
    ''' trailing comma. Columns whose header text is Description_2, Description_3 or Description_4
    ''' are skipped in both the header and the rows, and they are matched by text, so renaming those
    ''' columns in LoadList brings them back into the export. Any exception makes the function
    ''' return False.
    ''' </summary>
    Function ExportListViewToCSV(ByVal filename As String, ByVal lv As ListView) As Boolean
        Try
            ' The StreamWriter created from a path overwrites any existing file and writes UTF-8
            ' text.
            Dim objWriter As New System.IO.StreamWriter(filename)
            Dim iCntCol, iCntRow As Integer
            Dim strDesc1 As String

            'Write header columns
            For iCntCol = 0 To lv.Columns.Count - 1
                'Leave Description_2, Description_3 and Description_4 out of the header
                If lv.Columns.Item(iCntCol).Text = "Description_2" Or lv.Columns.Item(iCntCol).Text = "Description_3" Or lv.Columns.Item(iCntCol).Text = "Description_4" Then
                Else
                    ' For example, a header of Size "A" is written as "Size ""A""", which is the
                    ' quoting rule CSV readers expect for embedded quotes.
                    objWriter.Write(Chr(34) & lv.Columns.Item(iCntCol).Text.Replace(Chr(34), Chr(34) & Chr(34)) & Chr(34) & ",")
                End If


            Next
            objWriter.WriteLine()
            'Write listview data
            For iCntRow = 0 To lv.Items.Count - 1
                ' Columns are read in collection order, which is their creation order and not
                ' their on-screen order, so a user's column drag does not change the export.
                ' SubItems(iCntCol) needs as many sub-items as columns: the 39 columns match the
                ' item text plus the 38 sub-items built in LoadList and in ObjectHasChange's Add
                ' case.
                For iCntCol = 0 To lv.Columns.Count - 1
                    If lv.Columns.Item(iCntCol).Text = "Description_2" Or lv.Columns.Item(iCntCol).Text = "Description_3" Or lv.Columns.Item(iCntCol).Text = "Description_4" Then
                        strDesc1 = ""
                    Else
                        objWriter.Write(Chr(34) & lv.Items(iCntRow).SubItems(iCntCol).Text.Replace(Chr(34), Chr(34) & Chr(34)) & Chr(34) & ",")
                    End If
                Next
                objWriter.WriteLine()
            Next
            ' Close flushes the buffered text to the file; it is reached only when no exception
            ' has occurred.
            objWriter.Close()
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function


    ''' <summary>
    ''' Asks for a target path, exports the list and, on success, opens the file through the shell
    ''' with whatever program is associated with .csv files. A cancelled dialog or a failed export
    ''' ends the method with no message.
    ''' </summary>
    Public Sub TestExportToCSV()
        Dim objSFD As New SaveFileDialog
        objSFD.Filter = "CSV files (*.CSV)|*.csv"
        objSFD.FilterIndex = 1
        objSFD.RestoreDirectory = True

        If objSFD.ShowDialog = Windows.Forms.DialogResult.OK Then
            If ExportListViewToCSV(objSFD.FileName, Me.lvList) Then


                System.Diagnostics.Process.Start(objSFD.FileName)
            End If


        End If
    End Sub
    Private Sub DuplicateToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DuplicateToolStripMenuItem.Click
        btnDuplicate_Click(btnDuplicate, EventArgs.Empty)
    End Sub
    ''' <summary>
    ''' On a right click the context menu opens at the click point. The click offset is added to the
    ''' location of lvList's DisplayRectangle and is given in lvList's own coordinates.
    ''' </summary>
    Private Sub lvList_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvList.MouseClick
        If lvList.Items.Count <> -1 Then
            If e.Button = Windows.Forms.MouseButtons.Right Then
                Dim mLocation As Point

                mLocation = lvList.DisplayRectangle.Location
                mLocation.X = mLocation.X + e.X
                mLocation.Y = mLocation.Y + e.Y
                ContextMenuStrip1.Show(lvList, mLocation)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Lets the host pane supply its own progress bar in place of the default one; set it before
    ''' calling LoadList so that the loading progress appears there.
    ''' </summary>
    Public WriteOnly Property MainProgressBar() As ProgressBar
        Set(ByVal Value As ProgressBar)
            mobjProgressBar = Value
        End Set
    End Property

    ''' <summary>
    ''' Sets the captions, disables the print and export buttons and asks the manager to refresh its
    ''' instance; LoadList then reads that instance through GetInstance.
    ''' </summary>
    Public Sub LoadTitle()
        btnPrint.Enabled = False
        btnFilters.Enabled = False
        PaneCaption1.Caption = "Maintenance - Harmonise System Code"
        PaneCaption2.Caption = "Harmonise System Code"
        TradEConnectUC.HarmoniseSystemCodeMgr.GetInstanceRefresh()
    End Sub

    ''' <summary>
    ''' Rebuilds every row from the manager. The columns are created only on the first call, the
    ''' rows are cleared, and one item is built per record with a non-blank short code. The items
    ''' are added in a single AddRange, and a click on the first column is then simulated to order
    ''' them. For example, with 5 manager entries of which 2 have blank short codes, the array
    ''' starts with 5 slots, mintCtr ends at 3, it is trimmed to 3, 3 rows appear, and the caption
    ''' still reports 5.
    ''' </summary>
    Public Sub LoadList()
        Try
            mobjProgressBar.Visible = True
            ' The bar's Maximum is set to the manager Count below, and PerformStep runs once per
            ' entry, including skipped entries, so the bar reaches Maximum at the end of the loop.
            mobjProgressBar.Step = 1
            mobjProgressBar.Value = 0


            Dim mColumnClickEventArgs As ColumnClickEventArgs
            Dim mintCtr As Integer

            Dim mlvItem() As ListViewItem

            Dim mobjHarmoniseSystemCodeEntry As DictionaryEntry
            Dim mobjHarmoniseSystemCode As TradEConnectUC.HarmoniseSystemCode
            lvList.AllowColumnReorder = True
            lvList.Sorting = Windows.Forms.SortOrder.Ascending

            ' The guard stops repeated calls from adding the columns again. The order here defines
            ' the sub-item indexes used below and in ObjectHasChange's Update case, and the header
            ' texts are the ones the export matches on.
            If lvList.Columns.Count = 0 Then
                With lvList
                    .Columns.Add("Inhouse/Short Code", 120, HorizontalAlignment.Left)
                    .Columns.Add("HS Code", 100, HorizontalAlignment.Left)
                    .Columns.Add("SITC_Code", 100, HorizontalAlignment.Left)
                    .Columns.Add("Description_1", 100, HorizontalAlignment.Left)
                    .Columns.Add("Description_2", 100, HorizontalAlignment.Left)
                    .Columns.Add("Description_3", 100, HorizontalAlignment.Left)
                    .Columns.Add("Description_4", 100, HorizontalAlignment.Left)
                    .Columns.Add("Description_5", 100, HorizontalAlignment.Left)
                    .Columns.Add("Description_6", 100, HorizontalAlignment.Left)
                    .Columns.Add("Description_7", 100, HorizontalAlignment.Left)
                    .Columns.Add("Description_8", 100, HorizontalAlignment.Left)
                    .Columns.Add("Description_9", 100, HorizontalAlignment.Left)
                    .Columns.Add("Description_10", 100, HorizontalAlignment.Left)
                    .Columns.Add("Description_11", 100, HorizontalAlignment.Left)
                    .Columns.Add("HS_UOM", 100, HorizontalAlignment.Left)
                    .Columns.Add("HS_Type", 100, HorizontalAlignment.Left)
                    .Columns.Add("Six_Digit_AHTN_Indicator", 100, HorizontalAlignment.Left)
                    .Columns.Add("Brand", 100, HorizontalAlignment.Left)
                    .Columns.Add("Model", 100, HorizontalAlignment.Left)
                    .Columns.Add("Import_Indicator", 100, HorizontalAlignment.Left)
                    .Columns.Add("Export_Indicator", 100, HorizontalAlignment.Left)
                    .Columns.Add("Transhipment_Indicator", 100, HorizontalAlignment.Left)
                    .Columns.Add("Duty_Rate_Description", 100, HorizontalAlignment.Left)
                    .Columns.Add("Duty_Rate_UOM", 100, HorizontalAlignment.Left)
                    .Columns.Add("Duty_Rate_Type", 100, HorizontalAlignment.Left)
                    .Columns.Add("Duty_Rate_1_Full", 100, HorizontalAlignment.Left)
                    .Columns.Add("Duty_Rate_2_Excise", 100, HorizontalAlignment.Left)
                    .Columns.Add("Duty_Rate_3", 100, HorizontalAlignment.Left)
                    .Columns.Add("Preferential_Rate", 100, HorizontalAlignment.Left)
                    .Columns.Add("IM_CA_Description", 500, HorizontalAlignment.Left)
                    .Columns.Add("EX_CA_Description", 500, HorizontalAlignment.Left)
                    .Columns.Add("TP_CA_Description", 500, HorizontalAlignment.Left)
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

            ' Reloads the shared instance into the field, which the edit, duplicate and change
            ' handlers later use.
            mobjHarmoniseSystemCodeMgr = TradEConnectUC.HarmoniseSystemCodeMgr.GetInstance

            mobjProgressBar.Maximum = mobjHarmoniseSystemCodeMgr.Count

            ' Sized for every entry, because blank entries are known only inside the loop. A Count
            ' of 0 gives an upper bound of -1, which is an empty array.
            ReDim mlvItem(mobjHarmoniseSystemCodeMgr.Count - 1)

            mintCtr = 0

            For Each mobjHarmoniseSystemCodeEntry In mobjHarmoniseSystemCodeMgr
                mobjHarmoniseSystemCode = mobjHarmoniseSystemCodeEntry.Value

                ' VB's Trim turns Nothing into an empty string, so records whose short code is
                ' missing, empty or only spaces are all skipped.
                If Len(Trim(mobjHarmoniseSystemCode.InhouseShortCode)) <> 0 Then

                    ' The visible text is the record's ToString, but the Tag is the short code.
                    ' Delete, Edit, Duplicate and the Update case all find records by the Tag, so
                    ' that is the value that must match the manager's key.
                    mlvItem(mintCtr) = New ListViewItem(mobjHarmoniseSystemCode.ToString)
                    mlvItem(mintCtr).Tag = mobjHarmoniseSystemCode.InhouseShortCode

                    ' Sub-item 0 is the item's own text, so inserting at 1 up to 38 in turn is the
                    ' same as appending them, and it lines each value up with its column.
                    mlvItem(mintCtr).SubItems.Insert(1, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.HSCode))
                    mlvItem(mintCtr).SubItems.Insert(2, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.SITCCode))
                    mlvItem(mintCtr).SubItems.Insert(3, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.Description1))
                    mlvItem(mintCtr).SubItems.Insert(4, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.Description2))
                    mlvItem(mintCtr).SubItems.Insert(5, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.Description3))
                    mlvItem(mintCtr).SubItems.Insert(6, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.Description4))
                    mlvItem(mintCtr).SubItems.Insert(7, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.Description5))
                    mlvItem(mintCtr).SubItems.Insert(8, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.Description6))
                    mlvItem(mintCtr).SubItems.Insert(9, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.Description7))
                    mlvItem(mintCtr).SubItems.Insert(10, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.Description8))
                    mlvItem(mintCtr).SubItems.Insert(11, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.Description9))
                    mlvItem(mintCtr).SubItems.Insert(12, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.Description10))
                    mlvItem(mintCtr).SubItems.Insert(13, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.Description11))
                    mlvItem(mintCtr).SubItems.Insert(14, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.HSUOM))
                    mlvItem(mintCtr).SubItems.Insert(15, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.HSType))
                    mlvItem(mintCtr).SubItems.Insert(16, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.SixDigitAHTNIndicator))
                    mlvItem(mintCtr).SubItems.Insert(17, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.Brand))
                    mlvItem(mintCtr).SubItems.Insert(18, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.Model))
                    mlvItem(mintCtr).SubItems.Insert(19, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.ImportIndicator))
                    mlvItem(mintCtr).SubItems.Insert(20, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.ExportIndicator))
                    mlvItem(mintCtr).SubItems.Insert(21, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.TranshipmentIndicator))
                    mlvItem(mintCtr).SubItems.Insert(22, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.DutyRateDescription))
                    mlvItem(mintCtr).SubItems.Insert(23, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.DutyRateUOM))
                    mlvItem(mintCtr).SubItems.Insert(24, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.DutyRateType))
                    mlvItem(mintCtr).SubItems.Insert(25, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.DutyRate1Full))
                    mlvItem(mintCtr).SubItems.Insert(26, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.DutyRate2Excise))
                    mlvItem(mintCtr).SubItems.Insert(27, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.DutyRate3))
                    mlvItem(mintCtr).SubItems.Insert(28, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.PreferentialRate))
                    mlvItem(mintCtr).SubItems.Insert(29, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.ImportCADescription))
                    mlvItem(mintCtr).SubItems.Insert(30, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.ExportCADescription))
                    mlvItem(mintCtr).SubItems.Insert(31, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.TranshipmentCADescription))
                    mlvItem(mintCtr).SubItems.Insert(32, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.ReleaseNumber))
                    mlvItem(mintCtr).SubItems.Insert(33, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.ReleaseDate))
                    mlvItem(mintCtr).SubItems.Insert(34, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.PreviousReleaseNumber))
                    mlvItem(mintCtr).SubItems.Insert(35, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.PreviousReleaseDate))
                    mlvItem(mintCtr).SubItems.Insert(36, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.ReferenceID))
                    mlvItem(mintCtr).SubItems.Insert(37, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.EffectiveDate))
                    mlvItem(mintCtr).SubItems.Insert(38, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.ExpiryDate))

                    mintCtr = mintCtr + 1
                End If

                ' Stepped outside the If, so skipped records still move the bar.
                mobjProgressBar.PerformStep()
            Next

            ' Trims the array to the kept items. When none are kept, the upper bound of -1 leaves
            ' an empty array, and AddRange then adds nothing.
            ReDim Preserve mlvItem(mintCtr - 1)

            ' Adding all rows in one AddRange between BeginUpdate and EndUpdate stops the control
            ' from redrawing once for each row.
            lvList.BeginUpdate()
            lvList.Items.AddRange(mlvItem)
            lvList.EndUpdate()
            mColumnClickEventArgs = New ColumnClickEventArgs(0)
            ' Runs the column-click handler as if the first column header had been clicked, so the
            ' fresh rows get that handler's ordering for column 0.
            lvList_ColumnClick(lvList, mColumnClickEventArgs)
            mobjProgressBar.Visible = False
            lvList.Focus()

            PaneCaption2.Caption = "Harmonise System Code |                                                                                                   Total Record Found : " & mobjHarmoniseSystemCodeMgr.Count

        Catch ex As Exception
            MessageBox.Show("TradEConnect Error: " & ex.Message & ". Error has been logged", "Harmonise System Code")
            ' Hides the bar here as well, because the line that hides it in the Try block is
            ' skipped when an exception occurs before it.
            mobjProgressBar.Visible = False
            ' As in DeleteButton_Click, the CalnoRix log needs the Administrator role, while the
            ' error database log is always written.
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then CalnoRix.Utilities.CalnoRixExceptionEvent.LogNoPrompt(ex)
            TradEConnectDC.ErrorDatabase.LogException(ex)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Handles a record's change event. Add puts the record in the manager and appends a row with
    ''' the same 39-value layout that LoadList builds. Unlike LoadList, it does not skip a blank
    ''' short code. Update finds the first row whose Tag equals the short code and overwrites
    ''' sub-items 1 to 38, leaving the row text in column 0 as it was. Any other change kind only
    ''' refreshes the total in the caption.
    ''' </summary>
    Public Sub ObjectHasChange(ByVal sender As Object, ByVal e As ChangedEventArgs)

        Dim mlvItem As ListViewItem
        Dim mobjHarmoniseSystemCode As TradEConnectUC.HarmoniseSystemCode



        Try
            ' If sender is not a harmonised system code record, this conversion throws and the
            ' catch reports the error.
            mobjHarmoniseSystemCode = sender
            Select Case e.Change
                Case ChangedEventArgs.eChange.Add
                    ' The manager is updated first. If Add throws, no row is appended and the
                    ' catch runs instead.
                    mobjHarmoniseSystemCodeMgr.Add(mobjHarmoniseSystemCode)

                    mlvItem = New ListViewItem(mobjHarmoniseSystemCode.ToString)
                    mlvItem.Tag = mobjHarmoniseSystemCode.InhouseShortCode

                    mlvItem.SubItems.Add(mobjHarmoniseSystemCode.HSCode)
                    mlvItem.SubItems.Add(mobjHarmoniseSystemCode.SITCCode)
                    mlvItem.SubItems.Add(mobjHarmoniseSystemCode.Description1)
                    mlvItem.SubItems.Add(mobjHarmoniseSystemCode.Description2)
                    mlvItem.SubItems.Add(mobjHarmoniseSystemCode.Description3)
                    mlvItem.SubItems.Add(mobjHarmoniseSystemCode.Description4)
                    mlvItem.SubItems.Add(mobjHarmoniseSystemCode.Description5)
                    mlvItem.SubItems.Add(mobjHarmoniseSystemCode.Description6)
                    mlvItem.SubItems.Add(mobjHarmoniseSystemCode.Description7)
                    mlvItem.SubItems.Add(mobjHarmoniseSystemCode.Description8)
                    mlvItem.SubItems.Add(mobjHarmoniseSystemCode.Description9)
                    mlvItem.SubItems.Add(mobjHarmoniseSystemCode.Description10)
                    mlvItem.SubItems.Add(mobjHarmoniseSystemCode.Description11)
                    mlvItem.SubItems.Add(mobjHarmoniseSystemCode.HSUOM)
                    mlvItem.SubItems.Add(mobjHarmoniseSystemCode.HSType)
                    mlvItem.SubItems.Add(mobjHarmoniseSystemCode.SixDigitAHTNIndicator)
                    mlvItem.SubItems.Add(mobjHarmoniseSystemCode.Brand)
                    mlvItem.SubItems.Add(mobjHarmoniseSystemCode.Model)
                    mlvItem.SubItems.Add(mobjHarmoniseSystemCode.ImportIndicator)
                    mlvItem.SubItems.Add(mobjHarmoniseSystemCode.ExportIndicator)
                    mlvItem.SubItems.Add(mobjHarmoniseSystemCode.TranshipmentIndicator)
                    mlvItem.SubItems.Add(mobjHarmoniseSystemCode.DutyRateDescription)
                    mlvItem.SubItems.Add(mobjHarmoniseSystemCode.DutyRateUOM)
                    mlvItem.SubItems.Add(mobjHarmoniseSystemCode.DutyRateType)
                    mlvItem.SubItems.Add(mobjHarmoniseSystemCode.DutyRate1Full)
                    mlvItem.SubItems.Add(mobjHarmoniseSystemCode.DutyRate2Excise)
                    mlvItem.SubItems.Add(mobjHarmoniseSystemCode.DutyRate3)
                    mlvItem.SubItems.Add(mobjHarmoniseSystemCode.PreferentialRate)
                    mlvItem.SubItems.Add(mobjHarmoniseSystemCode.ImportCADescription)
                    mlvItem.SubItems.Add(mobjHarmoniseSystemCode.ExportCADescription)
                    mlvItem.SubItems.Add(mobjHarmoniseSystemCode.TranshipmentCADescription)
                    mlvItem.SubItems.Add(mobjHarmoniseSystemCode.ReleaseNumber)
                    mlvItem.SubItems.Add(mobjHarmoniseSystemCode.ReleaseDate)
                    mlvItem.SubItems.Add(mobjHarmoniseSystemCode.PreviousReleaseNumber)
                    mlvItem.SubItems.Add(mobjHarmoniseSystemCode.PreviousReleaseDate)
                    mlvItem.SubItems.Add(mobjHarmoniseSystemCode.ReferenceID)
                    mlvItem.SubItems.Add(mobjHarmoniseSystemCode.EffectiveDate)
                    mlvItem.SubItems.Add(mobjHarmoniseSystemCode.ExpiryDate)
                    lvList.Items.Add(mlvItem)

                Case ChangedEventArgs.eChange.Update
                    For Each mlvItem In Me.lvList.Items
                        ' Convert.ToString turns a missing Tag into an empty string, so the
                        ' comparison is made between strings. If no row matches, nothing is
                        ' changed.
                        If System.Convert.ToString(mlvItem.Tag) = mobjHarmoniseSystemCode.InhouseShortCode Then
                            mlvItem.SubItems(1).Text = mobjHarmoniseSystemCode.HSCode
                            mlvItem.SubItems(2).Text = mobjHarmoniseSystemCode.SITCCode
                            mlvItem.SubItems(3).Text = mobjHarmoniseSystemCode.Description1
                            mlvItem.SubItems(4).Text = mobjHarmoniseSystemCode.Description2
                            mlvItem.SubItems(5).Text = mobjHarmoniseSystemCode.Description3
                            mlvItem.SubItems(6).Text = mobjHarmoniseSystemCode.Description4
                            mlvItem.SubItems(7).Text = mobjHarmoniseSystemCode.Description5
                            mlvItem.SubItems(8).Text = mobjHarmoniseSystemCode.Description6
                            mlvItem.SubItems(9).Text = mobjHarmoniseSystemCode.Description7
                            mlvItem.SubItems(10).Text = mobjHarmoniseSystemCode.Description8
                            mlvItem.SubItems(11).Text = mobjHarmoniseSystemCode.Description9
                            mlvItem.SubItems(12).Text = mobjHarmoniseSystemCode.Description10
                            mlvItem.SubItems(13).Text = mobjHarmoniseSystemCode.Description11
                            mlvItem.SubItems(14).Text = mobjHarmoniseSystemCode.HSUOM
                            mlvItem.SubItems(15).Text = mobjHarmoniseSystemCode.HSType
                            ' The indicator columns go through Convert.ToBoolean here, so after an
                            ' update they show True or False, while LoadList and the Add case show
                            ' the property value as it is.
                            mlvItem.SubItems(16).Text = System.Convert.ToBoolean(mobjHarmoniseSystemCode.SixDigitAHTNIndicator).ToString
                            mlvItem.SubItems(17).Text = mobjHarmoniseSystemCode.Brand
                            mlvItem.SubItems(18).Text = mobjHarmoniseSystemCode.Model
                            mlvItem.SubItems(19).Text = System.Convert.ToBoolean(mobjHarmoniseSystemCode.ImportIndicator).ToString
                            mlvItem.SubItems(20).Text = System.Convert.ToBoolean(mobjHarmoniseSystemCode.ExportIndicator).ToString
                            mlvItem.SubItems(21).Text = System.Convert.ToBoolean(mobjHarmoniseSystemCode.TranshipmentIndicator).ToString
                            mlvItem.SubItems(22).Text = mobjHarmoniseSystemCode.DutyRateDescription
                            mlvItem.SubItems(23).Text = mobjHarmoniseSystemCode.DutyRateUOM
                            mlvItem.SubItems(24).Text = mobjHarmoniseSystemCode.DutyRateType
                            mlvItem.SubItems(25).Text = mobjHarmoniseSystemCode.DutyRate1Full
                            mlvItem.SubItems(26).Text = mobjHarmoniseSystemCode.DutyRate2Excise
                            mlvItem.SubItems(27).Text = mobjHarmoniseSystemCode.DutyRate3
                            mlvItem.SubItems(28).Text = mobjHarmoniseSystemCode.PreferentialRate
                            mlvItem.SubItems(29).Text = mobjHarmoniseSystemCode.ImportCADescription
                            mlvItem.SubItems(30).Text = mobjHarmoniseSystemCode.ExportCADescription
                            mlvItem.SubItems(31).Text = mobjHarmoniseSystemCode.TranshipmentCADescription
                            mlvItem.SubItems(32).Text = mobjHarmoniseSystemCode.ReleaseNumber
                            mlvItem.SubItems(33).Text = mobjHarmoniseSystemCode.ReleaseDate
                            mlvItem.SubItems(34).Text = mobjHarmoniseSystemCode.PreviousReleaseNumber
                            mlvItem.SubItems(35).Text = mobjHarmoniseSystemCode.PreviousReleaseDate
                            mlvItem.SubItems(36).Text = mobjHarmoniseSystemCode.ReferenceID
                            mlvItem.SubItems(37).Text = mobjHarmoniseSystemCode.EffectiveDate
                            mlvItem.SubItems(38).Text = mobjHarmoniseSystemCode.ExpiryDate

                            ' Stops at the first matching row, so any later row with the same Tag
                            ' keeps its old values.
                            Exit For
                        End If
                    Next
            End Select
            PaneCaption2.Caption = "Harmonise System Code |                                                                                                   Total Record Found : " & mobjHarmoniseSystemCodeMgr.Count

        Catch ex As Exception
            ' Any exception from Add or Update is shown and logged, and sets mbolItemExisted.
            ' The caption is then left unchanged.
            mbolItemExisted = True
            MessageBox.Show("TradEConnect Error: " & ex.Message & ". Error has been logged", "Harmonise System Code")
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then CalnoRix.Utilities.CalnoRixExceptionEvent.LogNoPrompt(ex)
            TradEConnectDC.ErrorDatabase.LogException(ex)
        End Try


    End Sub

    Private Sub mfrmHarmoniseSystemCode_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles mfrmHarmoniseSystemCode.Closed
        ' Clears the field once the form closes, which also detaches the pane from that form's
        ' events.
        mfrmHarmoniseSystemCode = Nothing
    End Sub

    Private Sub mobjHarmoniseSystemCode_ObjectChanged(ByVal sender As Object, ByVal e As TradEConnectUC.ChangedEventArgs) Handles mobjHarmoniseSystemCode.ObjectChanged
        ' Forwards the change event of whichever record the WithEvents field currently holds.
        Me.ObjectHasChange(sender, e)
    End Sub

    ''' <summary>
    ''' A plain flag that the pane stores for its host; nothing in this pane reads it.
    ''' </summary>
    Public Property HarmoniseSystemState() As Boolean
        Get
            Return mbolHarmoniseSystemState
        End Get
        Set(ByVal value As Boolean)
            mbolHarmoniseSystemState = value
        End Set
    End Property

#Region "Add and Edit"
    ''' <summary>Opens the edit form on a new record; its Save reaches ObjectHasChange through ObjectChanged.</summary>
    Protected Overrides Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The new record is placed in the WithEvents field before the form opens, so any
        ' ObjectChanged event that the form causes on it is already hooked up.
        mobjHarmoniseSystemCode = New TradEConnectUC.HarmoniseSystemCode
        mfrmHarmoniseSystemCode = New HarmoniseSystemCode.frmHarmoniseSystemCode(mobjHarmoniseSystemCode)
        ' ShowDialog blocks until the form closes; the Closed handler then clears the form field.
        mfrmHarmoniseSystemCode.ShowDialog()
    End Sub

    ''' <summary>Opens the edit form on the selected record; its Update reaches ObjectHasChange through ObjectChanged.</summary>
    Protected Overrides Sub EditButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' With no row selected, nothing opens.
        If lvList.SelectedItems.Count = 0 Then Exit Sub
        ' The record is looked up through the manager by the row's Tag, so the Update case later
        ' finds the same row again by the short code.
        mobjHarmoniseSystemCode = mobjHarmoniseSystemCodeMgr.Item(lvList.SelectedItems(0).Tag)
        mfrmHarmoniseSystemCode = New HarmoniseSystemCode.frmHarmoniseSystemCode(mobjHarmoniseSystemCode)
        mfrmHarmoniseSystemCode.ShowDialog()
    End Sub

    ''' <summary>Opens the edit form on a new record filled from the selected one; saved, it is a new row.</summary>
    Protected Overrides Sub btnDuplicate_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If lvList.SelectedItems.Count = 0 Then Exit Sub
        ' Duplicate is called on the selected record, and the record it returns takes over the
        ' WithEvents field, so only that returned record's events reach ObjectHasChange.
        mobjHarmoniseSystemCode = mobjHarmoniseSystemCodeMgr.Item(lvList.SelectedItems(0).Tag).Duplicate()
        mfrmHarmoniseSystemCode = New HarmoniseSystemCode.frmHarmoniseSystemCode(mobjHarmoniseSystemCode)
        mfrmHarmoniseSystemCode.ShowDialog()
    End Sub
#End Region
End Class
