' Lists the TradeNet declarations stored for the current CR number and lets the user import more
' or open one for editing. LoadList gets rows from LoadTradeNetMessages, copies them into
' dtMessages and builds one ListView row per record, advancing the progress bar. The Add handler
' opens the data-integration dialog. The Edit handler picks a declaration form from the first
' three letters of the message type. Both handlers call LoadList in their Finally blocks, so the
' list is reloaded however the dialog ends. All three report errors the same way: a message box,
' an extra exception log when the user is an administrator, and the error database.
Imports System.EventArgs
Imports System.Windows.Forms
Imports TradEConnectUC

Public Class pnlDataAdapterExplorer
    Inherits CalnoRix.Windows.Control.Base.PaneRight

    ''' <summary>
    ''' LoadList drives this bar. Until MainProgressBar assigns another one, it updates the bar
    ''' created here.
    ''' </summary>
    Private mobjProgressBar As New System.Windows.Forms.ProgressBar
    ''' <summary>
    ''' Replaced with a new table on every LoadList, so it only ever holds the rows of the latest
    ''' load.
    ''' </summary>
    Private dtMessages As DataTable
    Private mdteDateFrom As Date = CalnoRix.Utilities.CalnoRixConstant.MinDate
    Private mdteDateTo As Date = CalnoRix.Utilities.CalnoRixConstant.MinDate
    Private mstrErrorMessage As String

#Region "Initializaition"

    ''' <summary>
    ''' Write-only so the host can hand in its own bar. LoadList sets its Visible, Step, Value and
    ''' Maximum, so the caller's bar is reset on every reload.
    ''' </summary>
    Public WriteOnly Property MainProgressBar() As System.Windows.Forms.ProgressBar
        Set(ByVal Value As System.Windows.Forms.ProgressBar)
            mobjProgressBar = Value
        End Set

    End Property
#End Region


#Region "Methods"
    ''' <summary>
    ''' Passes the session's CR number, user and mailbox to the import dialog and writes an
    ''' audit-trail entry before showing it.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Dim frmDataIntegration As frmCalnoRixDataIntegration = New frmCalnoRixDataIntegration
        Try
            frmDataIntegration.DisplayCRNumber = AppPublicVariables.pstrCRNumber
            frmDataIntegration.DisplayUserID = AppPublicVariables.pstrUserID
            frmDataIntegration.DisplayMailboxID = AppPublicVariables.pstrMailboxID

            Dim lobjReports As CalnoRix.Reports.Reports = New CalnoRix.Reports.Reports()
            lobjReports.Write_Audit_Trail(AppPublicVariables.pstrCRNumber, AppPublicVariables.pstrUserID, "TradeNetMessage Add Panel", "Selected Import Message/Declaration Function by :" + AppPublicVariables.pstrUserID)
            lobjReports = Nothing

            frmDataIntegration.ShowDialog()
        Catch ex As Exception
            MessageBox.Show("TradEConnect Error: " & ex.Message & ". Error has been logged", "TradeNetMessage Add Panel")
            ' The extra CalnoRix log is written only for users in the Windows Administrator role.
            ' The error-database log below runs for every user.
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRix.Utilities.CalnoRixExceptionEvent.LogNoPrompt(ex)
            End If
            TradEConnectDC.ErrorDatabase.LogException(ex)
        Finally
            ' The Finally block runs on success and on error alike. The dialog is always disposed
            ' and the list reloaded, so anything it imported shows up straight away.
            frmDataIntegration.Dispose()
            Me.Cursor = System.Windows.Forms.Cursors.Default
            LoadList()
        End Try
    End Sub

    ''' <summary>
    ''' Acts only on the first selected row and only when its movement-mode cell equals "I". The
    ''' form is chosen from the first three characters of the message-type cell. For example,
    ''' "IPTDEC" gives "IPT", which opens the in-payment form and loads the record with code
    ''' "IPTDEC". Any prefix other than the five listed opens nothing.
    ''' </summary>
    Protected Overrides Sub EditButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            If lvList.SelectedItems.Count > 0 Then
                Dim lstrDocumentNumber As String, lstrMsgID As String, lstrCustomProcedureCode As String, lstrMovementMode As String

                ' The indexes follow LoadList's layout. SubItems(0) is the item text, then one
                ' sub-item per query column from index 1. That makes 1 Job_Number, 2 User_ID, 3
                ' Message_Type and 5 Message_Status.
                lstrDocumentNumber = lvList.SelectedItems(0).SubItems(1).Text.Trim
                lstrMsgID = lvList.SelectedItems(0).SubItems(2).Text.Trim
                lstrCustomProcedureCode = lvList.SelectedItems(0).SubItems(3).Text.Trim
                lstrMovementMode = lvList.SelectedItems(0).SubItems(5).Text.Trim

                If lstrMovementMode = "I" Then
                    Select Case Mid(Trim(lstrCustomProcedureCode), 1, 3)
                        Case "IPT"
                            Dim dbIP As New TradEPermit.UC.InPayment
                            ' Each case follows the same order: load the record with its type
                            ' code, build the form around it, set RecordType, CR number, user and
                            ' mailbox, call Bind_Controls, then show the form modally and dispose
                            ' it.
                            dbIP.LoadRecord(lstrDocumentNumber, AppPublicVariables.pstrCRNumber, lstrMsgID, "IPTDEC")

                            Dim fIP As New TradEPermit.InPayment.frmInPaymentDeclaration(dbIP)
                            fIP.RecordType = "Edit"
                            fIP.CRNumber = AppPublicVariables.pstrCRNumber
                            fIP.UserID = AppPublicVariables.pstrUserID
                            fIP.MailboxID = AppPublicVariables.pstrMailboxID
                            ' Called only after every property above is set and before ShowDialog,
                            ' the same as in the other four cases.
                            fIP.Bind_Controls()

                            fIP.ShowDialog()
                            fIP.Dispose()

                            dbIP = Nothing

                        Case "INP"
                            ' Non Dagangan melalui satu negeri
                            Dim dbINP As New TradEPermit.UC.InNonPayment
                            dbINP.LoadRecord(lstrDocumentNumber, AppPublicVariables.pstrCRNumber, lstrMsgID, "INPDEC")


                            Dim fINP As New TradEPermit.InNonPayment.frmInNonPaymentDeclaration(dbINP)
                            fINP.RecordType = "Edit"
                            fINP.CRNumber = AppPublicVariables.pstrCRNumber
                            fINP.UserID = AppPublicVariables.pstrUserID
                            fINP.MailboxID = AppPublicVariables.pstrMailboxID
                            fINP.Bind_Controls()

                            fINP.ShowDialog()
                            fINP.Dispose()

                            dbINP = Nothing

                        Case "OUT"
                            ' Permit Untuk Memasukkan Semula
                            Dim dbOUT As New TradEPermit.UC.Outward
                            dbOUT.LoadRecord(lstrDocumentNumber, AppPublicVariables.pstrCRNumber, lstrMsgID, "OUTDEC")

                            Dim fOUT As New TradEPermit.Outward.frmOutwardDeclaration(dbOUT)
                            fOUT.RecordType = "Edit"
                            fOUT.CRNumber = AppPublicVariables.pstrCRNumber
                            fOUT.UserID = AppPublicVariables.pstrUserID
                            fOUT.MailboxID = AppPublicVariables.pstrMailboxID
                            fOUT.Bind_Controls()

                            fOUT.ShowDialog()
                            fOUT.Dispose()

                            dbOUT = Nothing

                        Case "TNP"
                            ' Permit Perpindahan Tanah

                            Dim dbTNP As New TradEPermit.UC.TranshipmentMovement
                            dbTNP.LoadRecord(lstrDocumentNumber, AppPublicVariables.pstrCRNumber, lstrMsgID, "TNPDEC")

                            Dim fTNP As New TradEPermit.TranshipmentMovement.frmTranshipmentMovementDeclaration(dbTNP)
                            fTNP.RecordType = "Edit"
                            fTNP.CRNumber = AppPublicVariables.pstrCRNumber

                            fTNP.UserID = AppPublicVariables.pstrUserID
                            fTNP.MailboxID = AppPublicVariables.pstrMailboxID
                            fTNP.Bind_Controls()

                            fTNP.ShowDialog()
                            fTNP.Dispose()

                            dbTNP = Nothing
                        Case "COO"
                            Dim dbCOO As New TradEPermit.UC.CertificateOfOrigin
                            dbCOO.LoadRecord(lstrDocumentNumber, AppPublicVariables.pstrCRNumber, lstrMsgID, "COODEC")

                            Dim fCOO As New TradEPermit.CertificateOfOrigin.frmCertificateOfOriginDeclaration(dbCOO)
                            fCOO.RecordType = "Edit"
                            fCOO.CRNumber = AppPublicVariables.pstrCRNumber
                            fCOO.UserID = AppPublicVariables.pstrUserID
                            fCOO.MailboxID = AppPublicVariables.pstrMailboxID
                            fCOO.Bind_Controls()

                            fCOO.ShowDialog()
                            fCOO.Dispose()

                            dbCOO = Nothing

                    End Select
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("TradEConnect Error: " & ex.Message & ". Error has been logged", "TradeNetMessage Edit Panel")
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRix.Utilities.CalnoRixExceptionEvent.LogNoPrompt(ex)
            End If
            TradEConnectDC.ErrorDatabase.LogException(ex)
        Finally
            ' Reloads even when nothing was selected or an error was caught, so the list matches
            ' the database after any edit.
            LoadList()
        End Try

    End Sub


    ''' <summary>
    ''' Sends the context-menu Edit through the same handler, with btnEdit as the sender and empty
    ''' event args.
    ''' </summary>
    Private Sub EditToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles EditToolStripMenuItem.Click
        EditButton_Click(btnEdit, System.EventArgs.Empty)

    End Sub

    ''' <summary>
    ''' On a right click, opens ContextMenuStrip1 at the click point relative to lvList.
    ''' </summary>
    Private Sub lvList_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvList.MouseClick
        If lvList.Items.Count = -1 Then Exit Sub

        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' The click point is offset by the display rectangle's origin. For example, with an
            ' origin of (0,0), a click at (40,15) puts the menu at (40,15) within lvList.
            Dim lPosition As System.Drawing.Point = lvList.DisplayRectangle.Location()
            lPosition.X += e.X
            lPosition.Y += e.Y
            ContextMenuStrip1.Show(lvList, lPosition)
        End If

    End Sub


    ''' <summary>
    ''' Disables Print and Filters, since nothing else here handles them, and sets both pane
    ''' captions.
    ''' </summary>
    Public Sub LoadTitle()
        btnPrint.Enabled = False
        btnFilters.Enabled = False
        Me.PaneCaption1.Caption = "Maintenance - Imported TradeNet Declarations/Messages"
        Me.PaneCaption2.Caption = "TradeNet Imported Declarations/Messages"

    End Sub

    ''' <summary>
    ''' The declarations of this CR number that import can bring in (ttec_ted_trade_net_message), newest first, in the column
    ''' order EditButton_Click reads: job number, user ID, message type, date created, message status.
    ''' </summary>
    Public Function LoadTradeNetMessages() As DataTable
        Return TradEConnectDC.DBHelper.GetDataTable("SELECT Job_Number, User_ID, Message_Type, Date_Created, Message_Status FROM ttec_ted_trade_net_message " & _
            "WHERE CR_Number = @p0 AND Message_Type IN ('IPTDEC', 'INPDEC', 'OUTDEC', 'TNPDEC', 'COODEC') ORDER BY Date_Created DESC", AppPublicVariables.pstrCRNumber)
    End Function

    ''' <summary>
    ''' Fills lvList from the database. It clears the items, builds every row in an array, then adds
    ''' them all in one batch inside BeginUpdate/EndUpdate.
    ''' </summary>
    Public Sub LoadList()
        Try
            mobjProgressBar.Visible = True
            mobjProgressBar.Step = 1
            mobjProgressBar.Value = 0
            lvList.Items.Clear()

            lvList.AllowColumnReorder = True
            lvList.Sorting = SortOrder.None

            dtMessages = New DataTable
            ' Merging into a new, empty table brings across the query's columns as well as its
            ' rows, so the loops below can go through dtMessages.Columns.
            dtMessages.Merge(LoadTradeNetMessages)

            ' Headers are added only on the first load: one "Tag" column, 80 wide, then one per
            ' query column, 120 wide. Later reloads keep the existing headers and any order the
            ' user has dragged them into.
            If lvList.Columns.Count = 0 Then
                lvList.Columns.Add("Tag", 80, HorizontalAlignment.Left)
                For Each dcolumn As DataColumn In dtMessages.Columns
                    lvList.Columns.Add(dcolumn.ColumnName, 120, HorizontalAlignment.Left)
                Next
            End If

            ' Maximum equals the row count and Step is 1, so one PerformStep per row ends the bar
            ' exactly at Maximum.
            mobjProgressBar.Maximum = dtMessages.Rows.Count

            ' The upper bound is Count - 1, so zero rows gives an empty array and AddRange adds
            ' nothing. Five rows gives slots 0 to 4.
            Dim lstFiles() As ListViewItem = New ListViewItem(dtMessages.Rows.Count - 1) {}

            Dim i As Integer = 0
            Dim x As Integer

            For Each drMessage As DataRow In dtMessages.Rows
                lstFiles(i) = New ListViewItem(drMessage("Job_Number").ToString) 'Tag
                ' IIf evaluates both branches. The Tag gets the job number, or an empty string
                ' when the column is DBNull.
                lstFiles(i).Tag = IIf(Not IsDBNull(drMessage("Job_Number")), drMessage("Job_Number"), "")

                x = 1
                For Each dcolumn As DataColumn In dtMessages.Columns
                    ' Inserting at x = 1, 2, 3 … after the item's own text keeps the sub-items in
                    ' query-column order. DBNull values show as empty strings.
                    lstFiles(i).SubItems.Insert(x, New ListViewItem.ListViewSubItem(Nothing, CStr(IIf(Not IsDBNull(drMessage(dcolumn.ColumnName)), drMessage(dcolumn.ColumnName), ""))))
                    x += 1
                Next
                i += 1
                mobjProgressBar.PerformStep()
            Next

            lvList.BeginUpdate()
            lvList.Items.AddRange(lstFiles)
            lvList.EndUpdate()
            ' Calls the list's column-click handler directly for column 0, as if the user had
            ' clicked the first header after the reload.
            Dim methodArgs As ColumnClickEventArgs = New ColumnClickEventArgs(0)
            lvList_ColumnClick(Me.lvList, methodArgs)

            mobjProgressBar.Visible = False
            lvList.Focus()
            ' The caption ends with the number of rows loaded in this pass.
            Me.PaneCaption2.Caption = "TradeNetMessage |                                                                                                   Total Record Found : " & dtMessages.Rows.Count
        Catch ex As Exception
            MessageBox.Show("TradEConnect Error: " & ex.Message & ". Error has been logged", "TradeNetMessages Panel")
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRix.Utilities.CalnoRixExceptionEvent.LogNoPrompt(ex)
            End If
            TradEConnectDC.ErrorDatabase.LogException(ex)
        End Try
    End Sub

#End Region

    'Control Change
    Public Sub ObjectHasChange(ByVal sender As Object, ByVal e As ChangedEventArgs)
        Try

        Catch ex As Exception

        End Try
    End Sub


End Class
