Namespace Global.CalnoRix.Windows.Control.Base

    ''' <summary>
    ''' The right-hand pane of the code panels: two captions, the list and the buttons Add, Edit, Duplicate, Delete,
    ''' Print and Filters. Edit and Delete go to the overridable handlers; the panels wire Add themselves.
    ''' </summary>
    Public Class PaneRight
        Inherits UserControl

        ''' <summary>
        ''' The parts are Protected so that derived panels can fill the list, relabel the captions
        ''' and handle the buttons. Each part is created with the control, so none of them is
        ''' Nothing when the constructor runs.
        ''' </summary>
        Protected WithEvents PaneCaption1 As New PaneCaption
        Protected WithEvents PaneCaption2 As New PaneCaption
        Protected WithEvents lvList As New ListView
        Protected WithEvents btnAdd As New Button
        Protected WithEvents btnEdit As New Button
        Protected WithEvents btnDuplicate As New Button
        Protected WithEvents btnDelete As New Button
        Protected WithEvents btnPrint As New Button
        Protected WithEvents btnFilters As New Button
        Protected WithEvents cboColumns As New ComboBox
        ''' <summary>
        ''' -1 matches no column, so the first header click on any column sorts ascending.
        ''' </summary>
        Private mintSortColumn As Integer = -1
        ''' <summary>
        ''' Direction of the last sort. lvList_HeaderClick reads it together with mintSortColumn to
        ''' decide whether a click reverses the order.
        ''' </summary>
        Private mbolDescending As Boolean

        Public Sub New()
            Dim pnlButtons As New FlowLayoutPanel
            PaneCaption1.Dock = DockStyle.Top
            PaneCaption1.Font = New Font(Font, FontStyle.Bold)
            PaneCaption2.Dock = DockStyle.Top
            lvList.Name = "lvList"
            lvList.View = View.Details
            lvList.FullRowSelect = True
            lvList.HideSelection = False
            lvList.MultiSelect = False
            lvList.Dock = DockStyle.Fill
            pnlButtons.Dock = DockStyle.Bottom
            pnlButtons.Height = 30
            cboColumns.DropDownStyle = ComboBoxStyle.DropDownList
            Dim intIndex As Integer = 0
            ' intIndex keeps the three sequences in step: the n-th button gets the n-th text and
            ' name. The ampersand marks the access key, so Alt+U presses Duplicate and Alt+F
            ' presses Filters.
            For Each btnButton As Button In New Button() {btnAdd, btnEdit, btnDuplicate, btnDelete, btnPrint, btnFilters}
                btnButton.Text = New String() {"&Add...", "&Edit...", "D&uplicate...", "&Delete", "&Print...", "&Filters..."}(intIndex)
                btnButton.Name = New String() {"btnAdd", "btnEdit", "btnDuplicate", "btnDelete", "btnPrint", "btnFilters"}(intIndex)
                pnlButtons.Controls.Add(btnButton)
                intIndex += 1
            Next
            ' The column combo sits in the same flow panel, after the six buttons.
            ' FillComboColumns fills it.
            pnlButtons.Controls.Add(cboColumns)
            ' Windows Forms docks controls from the end of the Controls collection back to the
            ' start. PaneCaption1 is therefore docked at the top first, PaneCaption2 below it,
            ' then the button row at the bottom. The list, at index 0, is docked last and fills
            ' the space left over.
            Controls.AddRange(New System.Windows.Forms.Control() {lvList, pnlButtons, PaneCaption2, PaneCaption1})
        End Sub

        ''' <summary>The panels' designers bring the captions to the front; the list, docked last, then fills the space below them.</summary>
        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            lvList.BringToFront()
            MyBase.OnLoad(e)
        End Sub

        ''' <summary>
        ''' Neither Add nor Duplicate has a Handles clause here, so these empty bodies run only when
        ''' a derived panel wires the button's Click or calls them itself.
        ''' </summary>
        Protected Overridable Sub btnAdd_Click(ByVal sender As Object, ByVal e As EventArgs)
        End Sub

        Protected Overridable Sub btnDuplicate_Click(ByVal sender As Object, ByVal e As EventArgs)
        End Sub

        ''' <summary>
        ''' Handles sits on an Overridable method, so a click on Edit runs the derived panel's
        ''' override. When a panel overrides nothing, the click does nothing.
        ''' </summary>
        Protected Overridable Sub EditButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnEdit.Click
        End Sub

        Protected Overridable Sub DeleteButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDelete.Click
        End Sub

        ''' <summary>Sorts the list ascending by the given column (the panels call it after each load).</summary>
        Protected Sub lvList_ColumnClick(ByVal sender As Object, ByVal e As ColumnClickEventArgs)
            ' Always ascending. Because SortList also records the column, a header click on that
            ' same column right afterwards sorts it descending.
            SortList(e.Column, False)
        End Sub

        ''' <summary>A click on a header sorts by that column; a second click on the same column reverses the order.</summary>
        Private Sub lvList_HeaderClick(ByVal sender As Object, ByVal e As ColumnClickEventArgs) Handles lvList.ColumnClick
            ' The second argument is True only when the same column is clicked while it is
            ' ascending. Tracing three clicks on column 2: the first gives ascending (2 is not
            ' -1), the second descending, and the third ascending again, because mbolDescending is
            ' then True.
            SortList(e.Column, e.Column = mintSortColumn AndAlso Not mbolDescending)
        End Sub

        Private Sub SortList(ByVal intColumn As Integer, ByVal bolDescending As Boolean)
            ' The state is stored before sorting, so the next header click compares with this
            ' sort, whichever method asked for it.
            mintSortColumn = intColumn
            mbolDescending = bolDescending
            ' A new sorter holds its own copy of the column and direction. The list sorts with
            ' whatever sorter it has at that moment, so older sorters need not be kept.
            lvList.ListViewItemSorter = New ListViewColumnSorter(intColumn, bolDescending)
            lvList.Sort()
        End Sub

        ''' <summary>Fills the column combo with the list's column headers.</summary>
        Public Sub FillComboColumns()
            ' Clearing first lets the panels call this after each load without headers piling up
            ' in the combo.
            cboColumns.Items.Clear()
            For Each colHeader As ColumnHeader In lvList.Columns
                cboColumns.Items.Add(colHeader.Text)
            Next
            ' The first header is selected so the combo always shows a column. When the list has
            ' no columns, nothing is selected.
            If cboColumns.Items.Count > 0 Then cboColumns.SelectedIndex = 0
        End Sub

        Private Class ListViewColumnSorter
            Implements IComparer
            Private mintColumn As Integer
            Private mbolDescending As Boolean

            Public Sub New(ByVal intColumn As Integer, ByVal bolDescending As Boolean)
                mintColumn = intColumn
                mbolDescending = bolDescending
            End Sub

            Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
                ' Cells are compared as text, ignoring case and using the current culture. Numbers
                ' therefore sort as strings: "10" comes before "9".
                Dim intResult As Integer = String.Compare(CellText(x), CellText(y), StringComparison.CurrentCultureIgnoreCase)
                If mbolDescending Then
                    ' Negating the result reverses the order for a descending sort without a
                    ' second comparison.
                    Return -intResult
                Else
                    Return intResult
                End If
            End Function

            Private Function CellText(ByVal objItem As Object) As String
                Dim lviItem As ListViewItem = CType(objItem, ListViewItem)
                ' SubItems(0) is the item's own text. An item with fewer sub-items than the sorted
                ' column counts as empty text, so it comes first when ascending and last when
                ' descending.
                If mintColumn < lviItem.SubItems.Count Then
                    Return lviItem.SubItems(mintColumn).Text
                Else
                    Return ""
                End If
            End Function
        End Class
    End Class
End Namespace
