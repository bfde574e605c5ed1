''' <summary>
''' Shows harmonised system code records in a 39-column ListView pane and keeps the rows in step
''' with change events. LoadTitle sets the captions and calls GetInstanceRefresh on the manager
''' type. LoadList then takes the manager from GetInstance and builds one row per entry whose
''' in-house code is not blank, storing that code in the row's Tag. ObjectHasChange is reached
''' through the ObjectChanged event of the object assigned by the default property. It either
''' appends a row or rewrites the row whose Tag matches, and both paths depend on the subitem order
''' matching the column order set in LoadList. Context-menu items forward to the button handlers, a
''' right click opens that menu, and the CSV export writes every column except Description_2 to
''' Description_4.
''' </summary>
Public Class pnlNewHarmoniseSystemCode
    Inherits CalnoRix.Windows.Control.Base.PaneRight

    ''' <summary>
    ''' Declared WithEvents, so whichever object the default property assigns has its ObjectChanged
    ''' event routed to mobjHarmoniseSystemCode_ObjectChanged; assigning a new object moves the
    ''' subscription to it.
    ''' </summary>
    Private WithEvents mobjHarmoniseSystemCode As TradEConnectUC.HarmoniseSystemCode
    ''' <summary>
    ''' Manager whose DictionaryEntry values are HarmoniseSystemCode objects. LoadList replaces it
    ''' with GetInstance, and ObjectHasChange adds to it and reads its Count for the caption.
    ''' </summary>
    Private mobjHarmoniseSystemCodeMgr As TradEConnectUC.NewHarmoniseSystemCodeMgr
    Private WithEvents mobjCASCProduct As TradEConnectUC.CASCProduct
    ''' <summary>
    ''' Declared WithEvents so its Closed event can clear the reference in
    ''' mfrmHarmoniseSystemCode_Closed.
    ''' </summary>
    Private WithEvents mfrmHarmoniseSystemCode As TradEConnectUC.HarmoniseSystemCode.frmHarmoniseSystemCode
    ''' <summary>
    ''' Set to True only inside the catch block of ObjectHasChange.
    ''' </summary>
    Private mbolItemExisted As Boolean = False
    ''' <summary>
    ''' Defaults to a fresh ProgressBar so LoadList can always set its properties; MainProgressBar
    ''' swaps in the caller's bar so the loading progress becomes visible there.
    ''' </summary>
    Private mobjProgressBar As New ProgressBar
    Private mbolHarmoniseSystemState As Boolean

    ''' <summary>
    ''' The index parameter is never read; only Value is stored. The Me. qualifier is needed because
    ''' the parameter has the same name as the field and would otherwise hide it.
    ''' </summary>
    Default Public WriteOnly Property HarmoniseSystemCode(ByVal mobjHarmoniseSystemCode As TradEConnectUC.HarmoniseSystemCode) As TradEConnectUC.HarmoniseSystemCode
        Set(ByVal Value As TradEConnectUC.HarmoniseSystemCode)
            Me.mobjHarmoniseSystemCode = Value
        End Set
    End Property


    ''' <summary>
    ''' As with the default property, the parameter is ignored and Me. selects the field. LoadList
    ''' overwrites this field with GetInstance, so a value set here lasts only until the next load.
    ''' </summary>
    Public WriteOnly Property HarmoniseSystemCodeMgr(ByVal mobjHarmoniseSystemCodeMgr As TradEConnectUC.NewHarmoniseSystemCodeMgr) As TradEConnectUC.NewHarmoniseSystemCodeMgr
        Set(ByVal Value As TradEConnectUC.NewHarmoniseSystemCodeMgr)
            Me.mobjHarmoniseSystemCodeMgr = Value
        End Set
    End Property

    ''' <summary>
    ''' LoadList shows, steps and hides whatever bar is set here, and the error path in LoadList
    ''' hides it too.
    ''' </summary>
    Public WriteOnly Property MainProgressBar() As ProgressBar
        Set(ByVal value As ProgressBar)
            mobjProgressBar = value
        End Set
    End Property
    Public Property HarmoniseSystemState As Boolean
        Get
            Return mbolHarmoniseSystemState
        End Get
        Set(value As Boolean)
            mbolHarmoniseSystemState = value
        End Set
    End Property
    'Add New
    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click

    End Sub
    ''' <summary>
    ''' The context-menu entries forward to the matching button handler, passing the button as
    ''' sender so both routes run the same code.
    ''' </summary>
    Private Sub AddNewToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddNewToolStripMenuItem.Click
        btnAdd_Click(btnAdd, System.EventArgs.Empty)
    End Sub


    'Edit
    Protected Overrides Sub EditButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub
    Private Sub EditToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditToolStripMenuItem.Click
        EditButton_Click(btnEdit, System.EventArgs.Empty)
    End Sub

    'Delete
    Protected Overrides Sub DeleteButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub
    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        DeleteButton_Click(btnDelete, System.EventArgs.Empty)
    End Sub

    'Export
    Private Sub btnFilters_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFilters.Click


    End Sub
    Private Sub ExportToToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportToToolStripMenuItem.Click
        btnFilters_Click(btnFilters, System.EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Writes every field quoted, with embedded quotes doubled and a comma after each field, the
    ''' last one included. For example, He said "hi" becomes "He said ""hi""",. Columns are skipped
    ''' by matching header text, and the same test is applied to the header row and to each data row
    ''' so the fields stay aligned. Columns are read in collection order, which user reordering
    ''' (AllowColumnReorder) does not change. Returns False on any exception and True otherwise.
    ''' </summary>
    Public Function ExportListViewToCSV(ByVal filename As String, ByVal lv As ListView) As Boolean
        Try
            ' create a CSV file
            Dim fs As New System.IO.StreamWriter(filename)
            Dim col, row As Integer
            ' create the column headers
            For col = 0 To lv.Columns.Count - 1
                If lv.Columns(col).Text = "Description_2" Or lv.Columns(col).Text = "Description_3" Or lv.Columns(col).Text = "Description_4" Then

                Else
                    ' The header text goes through the same quote escaping as the cells, so a
                    ' header containing a quote still yields one CSV field.
                    fs.Write("""" & lv.Columns(col).Text.Replace("""", """""") & """,")
                End If

            Next
            ' Ends the header line; each data row gets its own WriteLine after its inner loop.
            fs.WriteLine()
            ' create all of the rows
            For row = 0 To lv.Items.Count - 1
                For col = 0 To lv.Columns.Count - 1
                    If lv.Columns(col).Text = "Description_2" Or lv.Columns(col).Text = "Description_3" Or lv.Columns(col).Text = "Description_4" Then
                        Dim strDesc_234 As String = ""
                    Else
                        ' SubItems is indexed by column number, so each item needs a subitem for
                        ' every column; rows built by LoadList and ObjectHasChange have 39,
                        ' matching the 39 headers.
                        fs.Write("""" & lv.Items(row).SubItems(col).Text.Replace("""", """""") & """,")
                    End If

                Next
                fs.WriteLine()
            Next

            ' close the file
            fs.Close()
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Asks the user for a target path and exports lvList there. After a successful export it opens
    ''' the file through the shell's association for .csv, and nothing happens if the dialog is
    ''' cancelled or the export returns False.
    ''' </summary>
    Public Sub TestExportToCSV()
        Dim sfd As New SaveFileDialog

        ' set the filter to CSV files
        sfd.Filter = "CSV files (*.CSV)|*.csv"
        ' FilterIndex is 1-based, so 1 picks the only entry in the filter string.
        sfd.FilterIndex = 1 ' use the 1st entry in the list above
        sfd.RestoreDirectory = True ' keep the directory change private

        'If they cancel, don't export
        If sfd.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Export the data to CSV
            If ExportListViewToCSV(sfd.FileName, Me.lvList) Then

                ' open the file in the default handler (i.e. Excel for *.CSV files)
                Process.Start(sfd.FileName)

            End If
        End If


    End Sub
    'Duplicate
    Private Sub btnDuplicate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDuplicate.Click

    End Sub
    Private Sub DuplicateToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DuplicateToolStripMenuItem.Click
        btnDuplicate_Click(btnDuplicate, System.EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Opens ContextMenuStrip1 on a right click at the pointer position, with the position given in
    ''' lvList coordinates.
    ''' </summary>
    Private Sub lvList_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvList.MouseClick
        If Me.lvList.Items.Count = -1 Then Exit Sub

        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' The click position is offset by the origin of the list's display rectangle before
            ' being passed to Show, which treats the point as relative to lvList.
            Dim P As Point = lvList.DisplayRectangle.Location
            P.X += e.X
            P.Y += e.Y
            Me.ContextMenuStrip1.Show(Me.lvList, P)
        End If
    End Sub

    ''' <summary>
    ''' Must run before LoadList. It disables the print and filter buttons, sets both captions and
    ''' calls GetInstanceRefresh on the manager type; LoadList then reads the manager through
    ''' GetInstance.
    ''' </summary>
    Public Sub LoadTitle()
        btnPrint.Enabled = False
        btnFilters.Enabled = False
        Me.PaneCaption1.Caption = "Maintenance - Harmonise System Code - AHTN2022"
        Me.PaneCaption2.Caption = "Harmonise System Code - AHTN2022"

        TradEConnectUC.NewHarmoniseSystemCodeMgr.GetInstanceRefresh()
    End Sub

    ''' <summary>
    ''' Rebuilds the whole list from the manager. Each entry yields one row unless its in-house code
    ''' is blank. The progress bar steps once per manager entry, skipped ones included, so it
    ''' reaches Maximum exactly at the end of the loop. Any exception is shown to the user, logged
    ''' and not rethrown, and the progress bar is hidden.
    ''' </summary>
    Public Sub LoadList()
        Try
            mobjProgressBar.Visible = True
            Me.mobjProgressBar.Step = 1
            Me.mobjProgressBar.Value = 0
            Me.lvList.AllowColumnReorder = True
            Me.lvList.Sorting = SortOrder.Ascending

            ' Columns are created only on the first load; later calls keep the columns, including
            ' any user reordering, and just replace the rows.
            If Me.lvList.Columns.Count = 0 Then
                With Me.lvList
                    ' Column positions fixed here are the subitem indexes used throughout: 0 is
                    ' the in-house code, 1 the HS code, 3 to 13 the eleven descriptions and 38
                    ' ExpiryDate. Inserting or removing a column means shifting the Insert indexes
                    ' below, the Add order and the SubItems indexes in ObjectHasChange.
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
                    ' ReferenceID gets a 150 pixel width and the three CA description columns 500;
                    ' all other columns are 100 wide except the first at 120.
                    .Columns.Add("ReferenceID", 150, HorizontalAlignment.Left)
                    .Columns.Add("EffectiveDate", 100, HorizontalAlignment.Left)
                    .Columns.Add("ExpiryDate", 100, HorizontalAlignment.Left)
                End With
            End If

            Me.lvList.Items.Clear()

            ' Overwrites any manager supplied through HarmoniseSystemCodeMgr, so the list always
            ' reflects the instance refreshed in LoadTitle.
            Me.mobjHarmoniseSystemCodeMgr = TradEConnectUC.NewHarmoniseSystemCodeMgr.GetInstance()

            Me.mobjProgressBar.Maximum = Me.mobjHarmoniseSystemCodeMgr.Count

            ' Sized to the full entry count; with a count of 0 the bound is -1, which gives an
            ' empty array and no rows.
            Dim arlListViewItem(Me.mobjHarmoniseSystemCodeMgr.Count - 1) As System.Windows.Forms.ListViewItem
            Dim intCounter As Integer = 0
            Dim mobjDictionaryEntry As DictionaryEntry
            Dim mobjHarmonisedSystemCode As TradEConnectUC.HarmoniseSystemCode
            For Each mobjDictionaryEntry In Me.mobjHarmoniseSystemCodeMgr

                mobjHarmonisedSystemCode = CType(mobjDictionaryEntry.Value, TradEConnectUC.HarmoniseSystemCode)

                ' Len and Trim treat Nothing as an empty string, so entries with a null or
                ' whitespace-only code are skipped and leave an unused slot at the end of the
                ' array.
                If Len(Trim(mobjHarmonisedSystemCode.InhouseShortCode)) <> 0 Then
                    ' The row's display text comes from the object's ToString, while the Tag holds
                    ' the raw InhouseShortCode; ObjectHasChange finds rows by the Tag, not by the
                    ' text.
                    arlListViewItem(intCounter) = New ListViewItem(mobjHarmonisedSystemCode.ToString)
                    arlListViewItem(intCounter).Tag = mobjHarmonisedSystemCode.InhouseShortCode


                    ' A new ListViewItem already has subitem 0 (its own text), so inserting at 1,
                    ' 2, 3 and so on in sequence simply appends, giving 39 subitems that line up
                    ' with the 39 columns.
                    arlListViewItem(intCounter).SubItems.Insert(1, New ListViewItem.ListViewSubItem(Nothing, mobjHarmonisedSystemCode.HSCode))
                    arlListViewItem(intCounter).SubItems.Insert(2, New ListViewItem.ListViewSubItem(Nothing, mobjHarmonisedSystemCode.SITCCode))
                    arlListViewItem(intCounter).SubItems.Insert(3, New ListViewItem.ListViewSubItem(Nothing, mobjHarmonisedSystemCode.Description1))
                    arlListViewItem(intCounter).SubItems.Insert(4, New ListViewItem.ListViewSubItem(Nothing, mobjHarmonisedSystemCode.Description2))
                    arlListViewItem(intCounter).SubItems.Insert(5, New ListViewItem.ListViewSubItem(Nothing, mobjHarmonisedSystemCode.Description3))
                    arlListViewItem(intCounter).SubItems.Insert(6, New ListViewItem.ListViewSubItem(Nothing, mobjHarmonisedSystemCode.Description4))
                    arlListViewItem(intCounter).SubItems.Insert(7, New ListViewItem.ListViewSubItem(Nothing, mobjHarmonisedSystemCode.Description5))
                    arlListViewItem(intCounter).SubItems.Insert(8, New ListViewItem.ListViewSubItem(Nothing, mobjHarmonisedSystemCode.Description6))
                    arlListViewItem(intCounter).SubItems.Insert(9, New ListViewItem.ListViewSubItem(Nothing, mobjHarmonisedSystemCode.Description7))
                    arlListViewItem(intCounter).SubItems.Insert(10, New ListViewItem.ListViewSubItem(Nothing, mobjHarmonisedSystemCode.Description8))
                    arlListViewItem(intCounter).SubItems.Insert(11, New ListViewItem.ListViewSubItem(Nothing, mobjHarmonisedSystemCode.Description9))
                    arlListViewItem(intCounter).SubItems.Insert(12, New ListViewItem.ListViewSubItem(Nothing, mobjHarmonisedSystemCode.Description10))
                    arlListViewItem(intCounter).SubItems.Insert(13, New ListViewItem.ListViewSubItem(Nothing, mobjHarmonisedSystemCode.Description11))
                    arlListViewItem(intCounter).SubItems.Insert(14, New ListViewItem.ListViewSubItem(Nothing, mobjHarmonisedSystemCode.HSUOM))
                    arlListViewItem(intCounter).SubItems.Insert(15, New ListViewItem.ListViewSubItem(Nothing, mobjHarmonisedSystemCode.HSType))
                    arlListViewItem(intCounter).SubItems.Insert(16, New ListViewItem.ListViewSubItem(Nothing, mobjHarmonisedSystemCode.SixDigitAHTNIndicator))
                    arlListViewItem(intCounter).SubItems.Insert(17, New ListViewItem.ListViewSubItem(Nothing, mobjHarmonisedSystemCode.Brand))
                    arlListViewItem(intCounter).SubItems.Insert(18, New ListViewItem.ListViewSubItem(Nothing, mobjHarmonisedSystemCode.Model))
                    arlListViewItem(intCounter).SubItems.Insert(19, New ListViewItem.ListViewSubItem(Nothing, mobjHarmonisedSystemCode.ImportIndicator))
                    arlListViewItem(intCounter).SubItems.Insert(20, New ListViewItem.ListViewSubItem(Nothing, mobjHarmonisedSystemCode.ExportIndicator))
                    arlListViewItem(intCounter).SubItems.Insert(21, New ListViewItem.ListViewSubItem(Nothing, mobjHarmonisedSystemCode.TranshipmentIndicator))
                    arlListViewItem(intCounter).SubItems.Insert(22, New ListViewItem.ListViewSubItem(Nothing, mobjHarmonisedSystemCode.DutyRateDescription))
                    arlListViewItem(intCounter).SubItems.Insert(23, New ListViewItem.ListViewSubItem(Nothing, mobjHarmonisedSystemCode.DutyRateUOM))
                    arlListViewItem(intCounter).SubItems.Insert(24, New ListViewItem.ListViewSubItem(Nothing, mobjHarmonisedSystemCode.DutyRateType))
                    arlListViewItem(intCounter).SubItems.Insert(25, New ListViewItem.ListViewSubItem(Nothing, mobjHarmonisedSystemCode.DutyRate1Full))
                    arlListViewItem(intCounter).SubItems.Insert(26, New ListViewItem.ListViewSubItem(Nothing, mobjHarmonisedSystemCode.DutyRate2Excise))
                    arlListViewItem(intCounter).SubItems.Insert(27, New ListViewItem.ListViewSubItem(Nothing, mobjHarmonisedSystemCode.DutyRate3))
                    arlListViewItem(intCounter).SubItems.Insert(28, New ListViewItem.ListViewSubItem(Nothing, mobjHarmonisedSystemCode.PreferentialRate))
                    arlListViewItem(intCounter).SubItems.Insert(29, New ListViewItem.ListViewSubItem(Nothing, mobjHarmonisedSystemCode.ImportCADescription))
                    arlListViewItem(intCounter).SubItems.Insert(30, New ListViewItem.ListViewSubItem(Nothing, mobjHarmonisedSystemCode.ExportCADescription))
                    arlListViewItem(intCounter).SubItems.Insert(31, New ListViewItem.ListViewSubItem(Nothing, mobjHarmonisedSystemCode.TranshipmentCADescription))
                    arlListViewItem(intCounter).SubItems.Insert(32, New ListViewItem.ListViewSubItem(Nothing, mobjHarmonisedSystemCode.ReleaseNumber))
                    arlListViewItem(intCounter).SubItems.Insert(33, New ListViewItem.ListViewSubItem(Nothing, mobjHarmonisedSystemCode.ReleaseDate))
                    arlListViewItem(intCounter).SubItems.Insert(34, New ListViewItem.ListViewSubItem(Nothing, mobjHarmonisedSystemCode.PreviousReleaseNumber))
                    arlListViewItem(intCounter).SubItems.Insert(35, New ListViewItem.ListViewSubItem(Nothing, mobjHarmonisedSystemCode.PreviousReleaseDate))
                    arlListViewItem(intCounter).SubItems.Insert(36, New ListViewItem.ListViewSubItem(Nothing, mobjHarmonisedSystemCode.ReferenceID))
                    arlListViewItem(intCounter).SubItems.Insert(37, New ListViewItem.ListViewSubItem(Nothing, mobjHarmonisedSystemCode.EffectiveDate))
                    arlListViewItem(intCounter).SubItems.Insert(38, New ListViewItem.ListViewSubItem(Nothing, mobjHarmonisedSystemCode.ExpiryDate))
                    intCounter += 1
                End If

                Me.mobjProgressBar.PerformStep()
            Next


            ' Trims the unused trailing slots, since AddRange needs every element set. For
            ' example, with 5 entries and 2 blank codes, the array runs 0 to 4, intCounter ends at
            ' 3 and the array is cut to 0 to 2. When intCounter is 0 the bound becomes -1 and the
            ' array is empty.
            ReDim Preserve arlListViewItem(intCounter - 1)
            ' BeginUpdate and EndUpdate keep the list from redrawing while the batch of rows is
            ' added.
            Me.lvList.BeginUpdate()
            Me.lvList.Items.AddRange(arlListViewItem)
            Me.lvList.EndUpdate()

            ' Calls lvList_ColumnClick as if the first column header had been clicked, once the
            ' rows are in place.
            Dim mobjEventArg As New System.Windows.Forms.ColumnClickEventArgs(0)

            Call lvList_ColumnClick(Me.lvList, mobjEventArg)

            Me.mobjProgressBar.Visible = False

            Me.lvList.Focus()
            ' The count shown is the manager's Count, which includes the entries skipped for blank
            ' codes, so it can exceed the number of rows. Space(99) pads the gap between the two
            ' parts of the caption.
            Me.PaneCaption2.Caption = "Harmonise System Code | " & Space(99) & " Total Record Found : " & CStr(Me.mobjHarmoniseSystemCodeMgr.Count)
        Catch ex As Exception
            MessageBox.Show("TradEConnect Error: " & ex.Message & ". Error has been logged", "Harmonise System Code - AHTN2017")
            mobjProgressBar.Visible = False
            ' The extra prompt-free log runs only when the current Windows user is in the
            ' Administrator role; the database log on the following line runs in every case.
            If My.User.IsInRole(Microsoft.VisualBasic.ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRix.Utilities.CalnoRixExceptionEvent.LogNoPrompt(ex)
            End If
            TradEConnectDC.ErrorDatabase.LogException(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Keeps lvList and the manager in step with a single object. The sender must be a
    ''' HarmoniseSystemCode. For Added it adds the object to the manager and appends a new row. For
    ''' Updated it rewrites the first row whose Tag equals the object's InhouseShortCode and leaves
    ''' the list unchanged if no row matches. Any other eChange value only refreshes the caption.
    ''' </summary>
    Public Sub ObjectHasChange(ByVal sender As Object, ByVal e As TradEConnectUC.ChangedEventArgs)
        Try
            Dim mobjHarmonisedSystemCode As TradEConnectUC.HarmoniseSystemCode = CType(sender, TradEConnectUC.HarmoniseSystemCode)
            Dim mobjListViewItem As System.Windows.Forms.ListViewItem

            Select Case e.Change
                Case TradEConnectUC.ChangedEventArgs.eChange.Added
                    ' The object goes into the manager before its row is built, so the caption
                    ' count set after the Select already includes it.
                    mobjHarmoniseSystemCodeMgr.Add(mobjHarmonisedSystemCode)
                    ' The row is built the same way as in LoadList: ToString becomes the text and
                    ' the code goes in the Tag. The Add calls must follow the column order,
                    ' because Add appends after subitem 0.
                    mobjListViewItem = New System.Windows.Forms.ListViewItem(mobjHarmonisedSystemCode.ToString)
                    mobjListViewItem.Tag = CStr(mobjHarmonisedSystemCode.InhouseShortCode)
                    mobjListViewItem.SubItems.Add(mobjHarmonisedSystemCode.HSCode)
                    mobjListViewItem.SubItems.Add(mobjHarmonisedSystemCode.SITCCode)
                    mobjListViewItem.SubItems.Add(mobjHarmonisedSystemCode.Description1)
                    mobjListViewItem.SubItems.Add(mobjHarmonisedSystemCode.Description2)
                    mobjListViewItem.SubItems.Add(mobjHarmonisedSystemCode.Description3)
                    mobjListViewItem.SubItems.Add(mobjHarmonisedSystemCode.Description4)
                    mobjListViewItem.SubItems.Add(mobjHarmonisedSystemCode.Description5)
                    mobjListViewItem.SubItems.Add(mobjHarmonisedSystemCode.Description6)
                    mobjListViewItem.SubItems.Add(mobjHarmonisedSystemCode.Description7)
                    mobjListViewItem.SubItems.Add(mobjHarmonisedSystemCode.Description8)
                    mobjListViewItem.SubItems.Add(mobjHarmonisedSystemCode.Description9)
                    mobjListViewItem.SubItems.Add(mobjHarmonisedSystemCode.Description10)
                    mobjListViewItem.SubItems.Add(mobjHarmonisedSystemCode.Description11)
                    mobjListViewItem.SubItems.Add(mobjHarmonisedSystemCode.HSUOM)
                    mobjListViewItem.SubItems.Add(mobjHarmonisedSystemCode.HSType)
                    mobjListViewItem.SubItems.Add(mobjHarmonisedSystemCode.SixDigitAHTNIndicator)
                    mobjListViewItem.SubItems.Add(mobjHarmonisedSystemCode.Brand)
                    mobjListViewItem.SubItems.Add(mobjHarmonisedSystemCode.Model)
                    mobjListViewItem.SubItems.Add(mobjHarmonisedSystemCode.ImportIndicator)
                    mobjListViewItem.SubItems.Add(mobjHarmonisedSystemCode.ExportIndicator)
                    mobjListViewItem.SubItems.Add(mobjHarmonisedSystemCode.TranshipmentIndicator)
                    mobjListViewItem.SubItems.Add(mobjHarmonisedSystemCode.DutyRateDescription)
                    mobjListViewItem.SubItems.Add(mobjHarmonisedSystemCode.DutyRateUOM)
                    mobjListViewItem.SubItems.Add(mobjHarmonisedSystemCode.DutyRateType)
                    mobjListViewItem.SubItems.Add(mobjHarmonisedSystemCode.DutyRate1Full)
                    mobjListViewItem.SubItems.Add(mobjHarmonisedSystemCode.DutyRate2Excise)
                    mobjListViewItem.SubItems.Add(mobjHarmonisedSystemCode.DutyRate3)
                    mobjListViewItem.SubItems.Add(mobjHarmonisedSystemCode.PreferentialRate)
                    mobjListViewItem.SubItems.Add(mobjHarmonisedSystemCode.ImportCADescription)
                    mobjListViewItem.SubItems.Add(mobjHarmonisedSystemCode.ExportCADescription)
                    mobjListViewItem.SubItems.Add(mobjHarmonisedSystemCode.TranshipmentCADescription)
                    mobjListViewItem.SubItems.Add(mobjHarmonisedSystemCode.ReleaseNumber)
                    mobjListViewItem.SubItems.Add(mobjHarmonisedSystemCode.ReleaseDate)
                    mobjListViewItem.SubItems.Add(mobjHarmonisedSystemCode.PreviousReleaseNumber)
                    mobjListViewItem.SubItems.Add(mobjHarmonisedSystemCode.PreviousReleaseDate)
                    mobjListViewItem.SubItems.Add(mobjHarmonisedSystemCode.ReferenceID)
                    mobjListViewItem.SubItems.Add(mobjHarmonisedSystemCode.EffectiveDate)
                    mobjListViewItem.SubItems.Add(mobjHarmonisedSystemCode.ExpiryDate)
                    Me.lvList.Items.Add(mobjListViewItem)
                Case TradEConnectUC.ChangedEventArgs.eChange.Updated

                    ' A linear scan over every row, comparing the Tag converted to a string with
                    ' the code. Exit For stops at the first match, so any later rows with the same
                    ' code keep their old values.
                    For Each mobjListViewItem In Me.lvList.Items
                        If Convert.ToString(mobjListViewItem.Tag) = mobjHarmonisedSystemCode.InhouseShortCode Then
                            mobjListViewItem.SubItems(1).Text = mobjHarmonisedSystemCode.HSCode
                            mobjListViewItem.SubItems(2).Text = mobjHarmonisedSystemCode.SITCCode
                            mobjListViewItem.SubItems(3).Text = mobjHarmonisedSystemCode.Description1
                            mobjListViewItem.SubItems(4).Text = mobjHarmonisedSystemCode.Description2
                            mobjListViewItem.SubItems(5).Text = mobjHarmonisedSystemCode.Description3
                            mobjListViewItem.SubItems(6).Text = mobjHarmonisedSystemCode.Description4
                            mobjListViewItem.SubItems(7).Text = mobjHarmonisedSystemCode.Description5
                            mobjListViewItem.SubItems(8).Text = mobjHarmonisedSystemCode.Description6
                            mobjListViewItem.SubItems(9).Text = mobjHarmonisedSystemCode.Description7
                            mobjListViewItem.SubItems(10).Text = mobjHarmonisedSystemCode.Description8
                            mobjListViewItem.SubItems(11).Text = mobjHarmonisedSystemCode.Description9
                            mobjListViewItem.SubItems(12).Text = mobjHarmonisedSystemCode.Description10
                            mobjListViewItem.SubItems(13).Text = mobjHarmonisedSystemCode.Description11
                            mobjListViewItem.SubItems(14).Text = mobjHarmonisedSystemCode.HSUOM
                            mobjListViewItem.SubItems(15).Text = mobjHarmonisedSystemCode.HSType
                            ' Only in this update path are the four indicator columns passed
                            ' through Convert.ToBoolean, so after an update they read True or
                            ' False. Rows built by LoadList or by the Added path show the property
                            ' value as given.
                            mobjListViewItem.SubItems(16).Text = Convert.ToBoolean(mobjHarmonisedSystemCode.SixDigitAHTNIndicator).ToString()
                            mobjListViewItem.SubItems(17).Text = mobjHarmonisedSystemCode.Brand
                            mobjListViewItem.SubItems(18).Text = mobjHarmonisedSystemCode.Model
                            mobjListViewItem.SubItems(19).Text = Convert.ToBoolean(mobjHarmonisedSystemCode.ImportIndicator).ToString()
                            mobjListViewItem.SubItems(20).Text = Convert.ToBoolean(mobjHarmonisedSystemCode.ExportIndicator).ToString()
                            mobjListViewItem.SubItems(21).Text = Convert.ToBoolean(mobjHarmonisedSystemCode.TranshipmentIndicator).ToString()
                            mobjListViewItem.SubItems(22).Text = mobjHarmonisedSystemCode.DutyRateDescription
                            mobjListViewItem.SubItems(23).Text = mobjHarmonisedSystemCode.DutyRateUOM
                            mobjListViewItem.SubItems(24).Text = mobjHarmonisedSystemCode.DutyRateType
                            mobjListViewItem.SubItems(25).Text = mobjHarmonisedSystemCode.DutyRate1Full
                            mobjListViewItem.SubItems(26).Text = mobjHarmonisedSystemCode.DutyRate2Excise
                            mobjListViewItem.SubItems(27).Text = mobjHarmonisedSystemCode.DutyRate3
                            mobjListViewItem.SubItems(28).Text = mobjHarmonisedSystemCode.PreferentialRate
                            mobjListViewItem.SubItems(29).Text = mobjHarmonisedSystemCode.ImportCADescription
                            mobjListViewItem.SubItems(30).Text = mobjHarmonisedSystemCode.ExportCADescription
                            mobjListViewItem.SubItems(31).Text = mobjHarmonisedSystemCode.TranshipmentCADescription
                            mobjListViewItem.SubItems(32).Text = mobjHarmonisedSystemCode.ReleaseNumber
                            mobjListViewItem.SubItems(33).Text = mobjHarmonisedSystemCode.ReleaseDate
                            mobjListViewItem.SubItems(34).Text = mobjHarmonisedSystemCode.PreviousReleaseNumber
                            mobjListViewItem.SubItems(35).Text = mobjHarmonisedSystemCode.PreviousReleaseDate
                            mobjListViewItem.SubItems(36).Text = mobjHarmonisedSystemCode.ReferenceID
                            mobjListViewItem.SubItems(37).Text = mobjHarmonisedSystemCode.EffectiveDate
                            mobjListViewItem.SubItems(38).Text = mobjHarmonisedSystemCode.ExpiryDate
                            Exit For
                        End If
                    Next mobjListViewItem
            End Select
            ' Recomputed after both Added and Updated from the manager's Count, using the same
            ' format as LoadList.
            Me.PaneCaption2.Caption = "Harmonise System Code | " & Space(99) & " Total Record Found : " & CStr(Me.mobjHarmoniseSystemCodeMgr.Count)
        Catch ex As Exception
            ' Any exception in this handler is not rethrown; it is shown and logged. This includes
            ' a failed cast of sender, a failed Add or a missing subitem. It sets mbolItemExisted.
            mbolItemExisted = True
            MessageBox.Show("TradEConnect Error: " & ex.Message & ". Error has been logged", "Harmonise System Code - AHTN2017")
            If My.User.IsInRole(Microsoft.VisualBasic.ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRix.Utilities.CalnoRixExceptionEvent.LogNoPrompt(ex)
            End If
            TradEConnectDC.ErrorDatabase.LogException(ex)
        End Try


    End Sub


    ''' <summary>
    ''' Clearing the WithEvents field after the form closes unhooks its events, so the closed form
    ''' raises nothing further into this pane.
    ''' </summary>
    Private Sub mfrmHarmoniseSystemCode_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles mfrmHarmoniseSystemCode.Closed
        Me.mfrmHarmoniseSystemCode = Nothing
    End Sub

    ''' <summary>
    ''' Bridges the WithEvents subscription to ObjectHasChange, passing on the sender unchanged
    ''' because ObjectHasChange casts it back to HarmoniseSystemCode.
    ''' </summary>
    Private Sub mobjHarmoniseSystemCode_ObjectChanged(ByVal sender As Object, ByVal e As TradEConnectUC.ChangedEventArgs) Handles mobjHarmoniseSystemCode.ObjectChanged
        Me.ObjectHasChange(sender, e)
    End Sub

End Class
