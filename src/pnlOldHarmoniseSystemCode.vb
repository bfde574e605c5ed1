' Shows the records held by the OldHarmoniseSystemCodeMgr singleton as a 39-column list view,
' keeps that list in step with add and update notifications, and exports the grid to a CSV file.
' LoadTitle sets the captions and calls the manager's GetInstanceRefresh. LoadList fetches the
' manager through GetInstance, builds one row per record with a non-blank in-house short code, and
' drives the progress bar. Each row carries its short code in the Tag, and ObjectHasChange uses
' that Tag to find the row to overwrite on Update. On Add it registers the record with the manager
' and appends a row in the same column order. Menu items forward to the matching button handlers
' so each pair shares one path.
Option Explicit On

Public Class pnlOldHarmoniseSystemCode

    Inherits CalnoRix.Windows.Control.Base.PaneRight

    ''' <summary>
    ''' Assigning this field through the default property hooks its ObjectChanged event to the
    ''' handler at the end of the class. Because it is WithEvents, a new assignment unhooks the
    ''' previous object.
    ''' </summary>
    Private WithEvents mobjHarmoniseSystemCode As TradEConnectUC.HarmoniseSystemCode
    ''' <summary>
    ''' Set by the HarmoniseSystemCodeMgr property but replaced by LoadList with the GetInstance
    ''' result. ObjectHasChange adds to and counts whatever this holds at that moment, so it must be
    ''' set or loaded before an Add notification arrives.
    ''' </summary>
    Private mobjHarmoniseSystemCodeMgr As TradEConnectUC.OldHarmoniseSystemCodeMgr
    Private WithEvents mobjCASCProduct As TradEConnectUC.CASCProduct
    ''' <summary>
    ''' Cleared when the form raises Closed, so a closed form is not kept alive through this field.
    ''' </summary>
    Private WithEvents mfrmHarmoniseSystemCode As TradEConnectUC.HarmoniseSystemCode.frmHarmoniseSystemCode
    Private mbolItemExisted As Boolean = False

    ''' <summary>
    ''' Starts as a private bar. MainProgressBar can swap in the caller's bar.
    ''' </summary>
    Private mobjProgressBar As New ProgressBar
    Private mbolHarmoniseSystemState As Boolean

#Region " Properties "

    ''' <summary>
    ''' Stores the assigned manager. LoadList later overwrites it with GetInstance, so a manager set
    ''' here serves ObjectHasChange only until the next LoadList.
    ''' </summary>
    Public WriteOnly Property HarmoniseSystemCodeMgr(ByVal mobjHarmoniseSystemCodeMgr As TradEConnectUC.OldHarmoniseSystemCodeMgr) As TradEConnectUC.OldHarmoniseSystemCodeMgr
        Set(ByVal Value As TradEConnectUC.OldHarmoniseSystemCodeMgr)
            Me.mobjHarmoniseSystemCodeMgr = Value
        End Set
    End Property

    ''' <summary>
    ''' Default write-only property. Assigning a record object rebinds the WithEvents field, so from
    ''' then on that object's ObjectChanged events refresh the list through ObjectHasChange.
    ''' </summary>
    Default Public WriteOnly Property HarmoniseSystemCode(ByVal mobjHarmoniseSystemCode As TradEConnectUC.HarmoniseSystemCode) As TradEConnectUC.HarmoniseSystemCode
        Set(ByVal Value As TradEConnectUC.HarmoniseSystemCode)
            Me.mobjHarmoniseSystemCode = Value
        End Set
    End Property

    ''' <summary>
    ''' LoadList shows, steps and hides whichever bar is held here. Set it before LoadList if the
    ''' progress should appear on the caller's bar.
    ''' </summary>
    Public WriteOnly Property MainProgressBar() As ProgressBar
        Set(ByVal value As ProgressBar)
            Me.mobjProgressBar = value
        End Set
    End Property

    Public Property HarmoniseSystemState() As Boolean
        Get
            Return Me.mbolHarmoniseSystemState
        End Get
        Set(ByVal value As Boolean)
            Me.mbolHarmoniseSystemState = value
        End Set
    End Property

#End Region

#Region " Command Item Event "

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click

    End Sub

    Private Sub AddNewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddNewToolStripMenuItem.Click
        ' Calls the Add button handler directly with empty event arguments, so the menu entry and
        ' the button share one code path.
        btnAdd_Click(Me.btnAdd, EventArgs.Empty)

    End Sub

    Protected Overrides Sub EditButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub EditToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditToolStripMenuItem.Click
        ' Routes to the overriding Edit handler, so any further override of EditButton_Click
        ' serves both the menu entry and the button.
        EditButton_Click(btnEdit, EventArgs.Empty)


    End Sub

    Protected Overrides Sub DeleteButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        ' Routes to the overriding Delete handler, keeping the menu entry and the button on the
        ' same path.
        DeleteButton_Click(Me.btnDelete, EventArgs.Empty)

    End Sub

    Private Sub btnFilters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFilters.Click

    End Sub

    Private Sub ExportToToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportToToolStripMenuItem.Click
        ' The Export entry forwards to the Filters button handler, not to TestExportToCSV. A
        ' direct call ignores btnFilters.Enabled, so LoadTitle disabling that button does not
        ' block this entry.
        btnFilters_Click(btnFilters, EventArgs.Empty)

    End Sub
    ''' <summary>
    ''' Writes a header line of column texts, then one line per row, leaving out the columns headed
    ''' Description_2, Description_3 and Description_4. Columns are walked by collection index,
    ''' which is creation order, so a user's drag-reorder of the grid does not change the file's
    ''' column order. Returns False if any step throws, for example when the file cannot be opened
    ''' for writing, and True otherwise.
    ''' </summary>
    Function ExportListViewToCSV(ByVal filename As String, ByVal lv As ListView) As Boolean
        Try
            Dim strdata As String = ""
            Dim writer As New System.IO.StreamWriter(filename)
            For c As Integer = 0 To lv.Columns.Count - 1

                ' Columns are skipped by exact header text. Renaming one of these headers in
                ' LoadList would put that column back into the export.
                If lv.Columns(c).Text = "Description_2" Or lv.Columns(c).Text = "Description_3" Or lv.Columns(c).Text = "Description_4" Then

                Else
                    ' Each field is quoted, inner quotes are doubled, and a comma follows, so
                    ' every line ends with a trailing comma. For example, a value a"b is written
                    ' as "a""b",
                    writer.Write("""" & lv.Columns(c).Text.Replace("""", """""") & """" & ",")


                End If
            Next

            writer.WriteLine()
            For r As Integer = 0 To lv.Items.Count - 1
                ' Reads SubItems(c2) for every column index, so each row needs at least as many
                ' subitems as there are columns. LoadList and ObjectHasChange both build 39, one
                ' per column.
                For c2 As Integer = 0 To lv.Columns.Count - 1

                    If lv.Columns(c2).Text = "Description_2" Or lv.Columns(c2).Text = "Description_3" Or lv.Columns(c2).Text = "Description_4" Then
                        strdata = ""
                    Else
                        writer.Write("""" & lv.Items(r).SubItems(c2).Text.Replace("""", """""") & """" & ",")
                    End If
                Next
                writer.WriteLine()
            Next

            writer.Close()
        Catch ex As Exception
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Asks for a target file and exports lvList to it. Only when the export returns True is the
    ''' file handed to the shell to open with its associated program. Cancelling the dialog does
    ''' nothing.
    ''' </summary>
    Sub TestExportToCSV()

        Dim dlg As New SaveFileDialog
        dlg.Filter = "CSV files (*.CSV)|*.csv"
        dlg.FilterIndex = 1
        ' RestoreDirectory puts the process's current directory back after the dialog closes, so
        ' picking a folder here does not shift relative paths used elsewhere.
        dlg.RestoreDirectory = True
        If dlg.ShowDialog() = DialogResult.OK Then

            Dim filename As String = dlg.FileName

            If ExportListViewToCSV(filename, Me.lvList) = True Then
                System.Diagnostics.Process.Start(filename)
            End If
        End If


    End Sub

    Private Sub btnDuplicate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDuplicate.Click

    End Sub

    Private Sub DuplicateToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DuplicateToolStripMenuItem.Click
        ' Forwards to the Duplicate button handler so both entries share one path.
        btnDuplicate_Click(btnDuplicate, EventArgs.Empty)

    End Sub


#End Region

#Region " Method "

    ''' <summary>
    ''' Shows the context menu only for right-clicks, at the click position inside the list.
    ''' </summary>
    Private Sub lvList_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvList.MouseClick
        If lvList.Items.Count = -1 Then Exit Sub
        Dim relativePoint As Point
        If e.Button <> Windows.Forms.MouseButtons.Right Then Return
        ' The menu position is the list's DisplayRectangle origin shifted by the click's client
        ' coordinates. With an origin of (0,0), a click at (40,15) opens the menu at (40,15)
        ' relative to lvList.
        relativePoint = lvList.DisplayRectangle.Location
        relativePoint.X += e.X
        relativePoint.Y += e.Y

        Me.ContextMenuStrip1.Show(lvList, relativePoint)
    End Sub

    ''' <summary>
    ''' Sets both pane captions, disables Print and Filters, then calls GetInstanceRefresh on the
    ''' manager type. LoadList separately obtains its manager with GetInstance.
    ''' </summary>
    Public Sub LoadTitle()
        Me.btnPrint.Enabled = False
        Me.btnFilters.Enabled = False
        Me.PaneCaption1.Caption = "Maintenance - Harmonise System Code - AHTN2017"
        Me.PaneCaption2.Caption = "Harmonise System Code - AHTN2017"

        TradEConnectUC.OldHarmoniseSystemCodeMgr.GetInstanceRefresh()

    End Sub


    ''' <summary>
    ''' Rebuilds every row from the manager singleton. On any exception it shows a message, hides
    ''' the progress bar and logs the error, leaving whatever rows were already cleared or added.
    ''' </summary>
    Public Sub LoadList()
        Try
            mobjProgressBar.Visible = True
            mobjProgressBar.Step = 1
            mobjProgressBar.Value = 0

            ' Sorting is set before rows go in, so the ListView orders rows by their first-column
            ' text as they are added.
            Me.lvList.AllowColumnReorder = True
            Me.lvList.Sorting = SortOrder.Ascending

            'Column declare if first time 
            If Me.lvList.Columns.Count = 0 Then
                ' Defines 39 columns, indices 0 to 38. Their order must match the subitem indexes
                ' used below and in ObjectHasChange, and the header texts the CSV export checks.
                With Me.lvList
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
            ' Rows are cleared on every call while the columns persist, so LoadList can be called
            ' again to refresh the grid.
            Me.lvList.Items.Clear()


            ' Replaces any manager set through the property with the singleton instance.
            ' ObjectHasChange then uses it for adds and for the record count.
            mobjHarmoniseSystemCodeMgr = TradEConnectUC.OldHarmoniseSystemCodeMgr.GetInstance

            ' The bar advances once per manager entry, skipped ones included, so it reaches
            ' Maximum exactly when the loop ends.
            mobjProgressBar.Maximum = mobjHarmoniseSystemCodeMgr.Count

            ' Sized for every entry up front and trimmed afterwards, with mi counting the rows
            ' actually filled. If Count is 0 the upper bound is -1, giving an empty array and no
            ' loop passes.
            Dim lvItem(mobjHarmoniseSystemCodeMgr.Count - 1) As ListViewItem
            Dim mi As Integer = 0
            Dim mobjHarmoniseSystemCode As TradEConnectUC.HarmoniseSystemCode
            For Each de As DictionaryEntry In mobjHarmoniseSystemCodeMgr

                mobjHarmoniseSystemCode = de.Value

                ' Entries whose in-house short code is empty or only spaces get no row, but they
                ' still count toward the progress bar and the caption total.
                If Len(Trim(mobjHarmoniseSystemCode.InhouseShortCode)) = 0 Then

                Else

                    ' The item's own text (subitem 0) is the record's ToString, while the Tag
                    ' keeps the short code for Update lookups. Subitems 1 to 38 are then inserted
                    ' in column order.
                    lvItem(mi) = New ListViewItem(mobjHarmoniseSystemCode.ToString)
                    lvItem(mi).Tag = mobjHarmoniseSystemCode.InhouseShortCode
                    lvItem(mi).SubItems.Insert(1, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.HSCode))
                    lvItem(mi).SubItems.Insert(2, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.SITCCode))
                    lvItem(mi).SubItems.Insert(3, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.Description1))
                    lvItem(mi).SubItems.Insert(4, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.Description2))
                    lvItem(mi).SubItems.Insert(5, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.Description3))
                    lvItem(mi).SubItems.Insert(6, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.Description4))
                    lvItem(mi).SubItems.Insert(7, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.Description5))
                    lvItem(mi).SubItems.Insert(8, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.Description6))
                    lvItem(mi).SubItems.Insert(9, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.Description7))
                    lvItem(mi).SubItems.Insert(10, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.Description8))
                    lvItem(mi).SubItems.Insert(11, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.Description9))
                    lvItem(mi).SubItems.Insert(12, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.Description10))
                    lvItem(mi).SubItems.Insert(13, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.Description11))
                    lvItem(mi).SubItems.Insert(14, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.HSUOM))
                    lvItem(mi).SubItems.Insert(15, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.HSType))
                    lvItem(mi).SubItems.Insert(16, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.SixDigitAHTNIndicator))
                    lvItem(mi).SubItems.Insert(17, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.Brand))
                    lvItem(mi).SubItems.Insert(18, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.Model))
                    lvItem(mi).SubItems.Insert(19, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.ImportIndicator))
                    lvItem(mi).SubItems.Insert(20, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.ExportIndicator))
                    lvItem(mi).SubItems.Insert(21, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.TranshipmentIndicator))
                    lvItem(mi).SubItems.Insert(22, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.DutyRateDescription))
                    lvItem(mi).SubItems.Insert(23, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.DutyRateUOM))
                    lvItem(mi).SubItems.Insert(24, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.DutyRateType))
                    lvItem(mi).SubItems.Insert(25, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.DutyRate1Full))
                    lvItem(mi).SubItems.Insert(26, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.DutyRate2Excise))
                    lvItem(mi).SubItems.Insert(27, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.DutyRate3))
                    lvItem(mi).SubItems.Insert(28, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.PreferentialRate))
                    lvItem(mi).SubItems.Insert(29, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.ImportCADescription))
                    lvItem(mi).SubItems.Insert(30, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.ExportCADescription))
                    lvItem(mi).SubItems.Insert(31, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.TranshipmentCADescription))
                    lvItem(mi).SubItems.Insert(32, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.ReleaseNumber))
                    lvItem(mi).SubItems.Insert(33, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.ReleaseDate))
                    lvItem(mi).SubItems.Insert(34, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.PreviousReleaseNumber))
                    lvItem(mi).SubItems.Insert(35, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.PreviousReleaseDate))
                    lvItem(mi).SubItems.Insert(36, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.ReferenceID))
                    lvItem(mi).SubItems.Insert(37, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.EffectiveDate))
                    lvItem(mi).SubItems.Insert(38, New ListViewItem.ListViewSubItem(Nothing, mobjHarmoniseSystemCode.ExpiryDate))
                    mi += 1
                End If
                mobjProgressBar.PerformStep()
            Next

            ' Trims the unused tail. With Count 5 and 2 blank codes, mi is 3 and the array becomes
            ' indices 0 to 2. If every code is blank, mi is 0 and bound -1 gives an empty array,
            ' so AddRange adds nothing.
            ReDim Preserve lvItem(mi - 1)
            ' BeginUpdate and EndUpdate bracket the bulk add so the control repaints once instead
            ' of once per row.
            Me.lvList.BeginUpdate()
            lvList.Items.AddRange(lvItem)
            Me.lvList.EndUpdate()

            ' Calls the list's column-click handler for column 0, as if the first header had been
            ' clicked, once all rows are in.
            Dim np As New System.Windows.Forms.ColumnClickEventArgs(0)
            Me.lvList_ColumnClick(Me.lvList, np)
            mobjProgressBar.Visible = False

            Me.lvList.Focus()

            ' The total is the manager's Count, so it includes entries skipped for a blank short
            ' code. With 5 entries and 2 blank codes, the caption says 5 while 3 rows show.
            PaneCaption2.Caption = "Harmonise System Code |                                                                                                   Total Record Found : " & mobjHarmoniseSystemCodeMgr.Count

        Catch ex As Exception
            MessageBox.Show("TradEConnect Error: " & ex.Message & ". Error has been logged", "Harmonise System Code - AHTN2017")
            mobjProgressBar.Visible = False
            ' Only administrators get the extra exception log. Every user's error still goes to
            ' the error database below.
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRix.Utilities.CalnoRixExceptionEvent.LogNoPrompt(ex)
            End If
            TradEConnectDC.ErrorDatabase.LogException(ex)
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Applies one change notification from a record object. Add registers it with the manager and
    ''' appends a row, and Update overwrites the matching row in place. Any other change kind
    ''' matches no Case, so only the caption total is refreshed.
    ''' </summary>
    Public Sub ObjectHasChange(ByVal sender As Object, _
                           ByVal e As TradEConnectUC.ChangedEventArgs)
        Try
            ' The sender must be a HarmoniseSystemCode. Any other type makes CType throw and lands
            ' in the Catch below.
            Dim mobjHarmoniseSystemCode As TradEConnectUC.HarmoniseSystemCode = CType(sender, TradEConnectUC.HarmoniseSystemCode)
            Dim item As ListViewItem

            Select Case e.Change
                ' The manager Add runs before the row is built, so if registration throws, no row
                ' is appended.
                Case TradEConnectUC.ChangedEventArgs.eChange.Add
                    'didaftarkan....
                    mobjHarmoniseSystemCodeMgr.Add(mobjHarmoniseSystemCode)
                    'membetulkan...
                    item = New ListViewItem(mobjHarmoniseSystemCode.ToString)
                    ' Subitems are appended in column order 1 to 38, giving the same layout
                    ' LoadList builds with Insert.
                    item.Tag = mobjHarmoniseSystemCode.InhouseShortCode
                    item.SubItems.Add(mobjHarmoniseSystemCode.HSCode)
                    item.SubItems.Add(mobjHarmoniseSystemCode.SITCCode)
                    item.SubItems.Add(mobjHarmoniseSystemCode.Description1)
                    item.SubItems.Add(mobjHarmoniseSystemCode.Description2)
                    item.SubItems.Add(mobjHarmoniseSystemCode.Description3)
                    item.SubItems.Add(mobjHarmoniseSystemCode.Description4)
                    item.SubItems.Add(mobjHarmoniseSystemCode.Description5)
                    item.SubItems.Add(mobjHarmoniseSystemCode.Description6)
                    item.SubItems.Add(mobjHarmoniseSystemCode.Description7)
                    item.SubItems.Add(mobjHarmoniseSystemCode.Description8)
                    item.SubItems.Add(mobjHarmoniseSystemCode.Description9)
                    item.SubItems.Add(mobjHarmoniseSystemCode.Description10)
                    item.SubItems.Add(mobjHarmoniseSystemCode.Description11)
                    item.SubItems.Add(mobjHarmoniseSystemCode.HSUOM)
                    item.SubItems.Add(mobjHarmoniseSystemCode.HSType)
                    item.SubItems.Add(mobjHarmoniseSystemCode.SixDigitAHTNIndicator)
                    item.SubItems.Add(mobjHarmoniseSystemCode.Brand)
                    item.SubItems.Add(mobjHarmoniseSystemCode.Model)
                    item.SubItems.Add(mobjHarmoniseSystemCode.ImportIndicator)
                    item.SubItems.Add(mobjHarmoniseSystemCode.ExportIndicator)
                    item.SubItems.Add(mobjHarmoniseSystemCode.TranshipmentIndicator)
                    item.SubItems.Add(mobjHarmoniseSystemCode.DutyRateDescription)
                    item.SubItems.Add(mobjHarmoniseSystemCode.DutyRateUOM)
                    item.SubItems.Add(mobjHarmoniseSystemCode.DutyRateType)
                    item.SubItems.Add(mobjHarmoniseSystemCode.DutyRate1Full)
                    item.SubItems.Add(mobjHarmoniseSystemCode.DutyRate2Excise)
                    item.SubItems.Add(mobjHarmoniseSystemCode.DutyRate3)
                    item.SubItems.Add(mobjHarmoniseSystemCode.PreferentialRate)
                    item.SubItems.Add(mobjHarmoniseSystemCode.ImportCADescription)
                    item.SubItems.Add(mobjHarmoniseSystemCode.ExportCADescription)
                    item.SubItems.Add(mobjHarmoniseSystemCode.TranshipmentCADescription)
                    item.SubItems.Add(mobjHarmoniseSystemCode.ReleaseNumber)
                    item.SubItems.Add(mobjHarmoniseSystemCode.ReleaseDate)
                    item.SubItems.Add(mobjHarmoniseSystemCode.PreviousReleaseNumber)
                    item.SubItems.Add(mobjHarmoniseSystemCode.PreviousReleaseDate)
                    item.SubItems.Add(mobjHarmoniseSystemCode.ReferenceID)
                    item.SubItems.Add(mobjHarmoniseSystemCode.EffectiveDate)
                    item.SubItems.Add(mobjHarmoniseSystemCode.ExpiryDate)

                    ' The row is appended even when the short code is blank, unlike LoadList,
                    ' which skips such records.
                    lvList.Items.Add(item)

                Case TradEConnectUC.ChangedEventArgs.eChange.Update
                    'kemaskini direkod....
                    For Each itemx As ListViewItem In Me.lvList.Items
                        ' Rows are matched by comparing the Tag as a string with the short code.
                        ' Only the first match is changed, and Exit For stops the scan. If no row
                        ' matches, nothing changes. Column 0, set from ToString, is never
                        ' rewritten here.
                        If Convert.ToString(itemx.Tag) = mobjHarmoniseSystemCode.InhouseShortCode Then

                            itemx.SubItems(1).Text = mobjHarmoniseSystemCode.HSCode
                            itemx.SubItems(2).Text = mobjHarmoniseSystemCode.SITCCode
                            itemx.SubItems(3).Text = mobjHarmoniseSystemCode.Description1
                            itemx.SubItems(4).Text = mobjHarmoniseSystemCode.Description2
                            itemx.SubItems(5).Text = mobjHarmoniseSystemCode.Description3
                            itemx.SubItems(6).Text = mobjHarmoniseSystemCode.Description4
                            itemx.SubItems(7).Text = mobjHarmoniseSystemCode.Description5
                            itemx.SubItems(8).Text = mobjHarmoniseSystemCode.Description6
                            itemx.SubItems(9).Text = mobjHarmoniseSystemCode.Description7
                            itemx.SubItems(10).Text = mobjHarmoniseSystemCode.Description8
                            itemx.SubItems(11).Text = mobjHarmoniseSystemCode.Description9
                            itemx.SubItems(12).Text = mobjHarmoniseSystemCode.Description10
                            itemx.SubItems(13).Text = mobjHarmoniseSystemCode.Description11
                            itemx.SubItems(14).Text = mobjHarmoniseSystemCode.HSUOM
                            itemx.SubItems(15).Text = mobjHarmoniseSystemCode.HSType
                            ' The four indicator columns go through Convert.ToBoolean, so they
                            ' show True or False. A value that cannot be converted throws into the
                            ' Catch, leaving the earlier columns of this row already updated.
                            itemx.SubItems(16).Text = Convert.ToBoolean(mobjHarmoniseSystemCode.SixDigitAHTNIndicator).ToString
                            itemx.SubItems(17).Text = mobjHarmoniseSystemCode.Brand
                            itemx.SubItems(18).Text = mobjHarmoniseSystemCode.Model
                            itemx.SubItems(19).Text = Convert.ToBoolean(mobjHarmoniseSystemCode.ImportIndicator).ToString
                            itemx.SubItems(20).Text = Convert.ToBoolean(mobjHarmoniseSystemCode.ExportIndicator).ToString
                            itemx.SubItems(21).Text = Convert.ToBoolean(mobjHarmoniseSystemCode.TranshipmentIndicator).ToString
                            itemx.SubItems(22).Text = mobjHarmoniseSystemCode.DutyRateDescription
                            itemx.SubItems(23).Text = mobjHarmoniseSystemCode.DutyRateUOM
                            itemx.SubItems(24).Text = mobjHarmoniseSystemCode.DutyRateType
                            itemx.SubItems(25).Text = mobjHarmoniseSystemCode.DutyRate1Full
                            itemx.SubItems(26).Text = mobjHarmoniseSystemCode.DutyRate2Excise
                            itemx.SubItems(27).Text = mobjHarmoniseSystemCode.DutyRate3
                            itemx.SubItems(28).Text = mobjHarmoniseSystemCode.PreferentialRate
                            itemx.SubItems(29).Text = mobjHarmoniseSystemCode.ImportCADescription
                            itemx.SubItems(30).Text = mobjHarmoniseSystemCode.ExportCADescription
                            itemx.SubItems(31).Text = mobjHarmoniseSystemCode.TranshipmentCADescription
                            itemx.SubItems(32).Text = mobjHarmoniseSystemCode.ReleaseNumber
                            itemx.SubItems(33).Text = mobjHarmoniseSystemCode.ReleaseDate
                            itemx.SubItems(34).Text = mobjHarmoniseSystemCode.PreviousReleaseNumber
                            itemx.SubItems(35).Text = mobjHarmoniseSystemCode.PreviousReleaseDate
                            itemx.SubItems(36).Text = mobjHarmoniseSystemCode.ReferenceID
                            itemx.SubItems(37).Text = mobjHarmoniseSystemCode.EffectiveDate
                            itemx.SubItems(38).Text = mobjHarmoniseSystemCode.ExpiryDate
                            Exit For
                        End If
                    Next

            End Select
            ' Runs after either case, and for unmatched change kinds too, so after a successful
            ' Add the total includes the new record.
            Me.PaneCaption2.Caption = "Harmonise System Code |                                                                                                   Total Record Found : " & mobjHarmoniseSystemCodeMgr.Count
        Catch ex As Exception
            ' Any failure, whether a cast, a manager Add or a conversion, sets this flag, shows a
            ' message and logs the error. The caption is not refreshed.
            mbolItemExisted = True
            MessageBox.Show("TradEConnect Error: " & ex.Message & ". Error has been logged", "Harmonise System Code - AHTN2017")
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRix.Utilities.CalnoRixExceptionEvent.LogNoPrompt(ex)
            End If
            TradEConnectDC.ErrorDatabase.LogException(ex)
        End Try
    End Sub

#End Region


    Private Sub mfrmHarmoniseSystemCode_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles mfrmHarmoniseSystemCode.Closed
        mfrmHarmoniseSystemCode = Nothing
    End Sub

    ''' <summary>
    ''' Events from the record assigned through the default property arrive here and follow the same
    ''' path as a direct call to ObjectHasChange.
    ''' </summary>
    Private Sub mobjHarmoniseSystemCode_ObjectChanged(ByVal sender As Object, ByVal e As TradEConnectUC.ChangedEventArgs) Handles mobjHarmoniseSystemCode.ObjectChanged
        ObjectHasChange(sender, e)
    End Sub

End Class
