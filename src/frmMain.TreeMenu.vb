' Drives the main form's navigation from two sources: the mtvMenu tree and a main menu built from
' a menu table. Tree clicks and tree selections run the same dispatch on node text. The five
' section nodes load an HTML page into PnlMessage1 and dock it, undocking every other pane in
' Panel1. Explorer nodes call their own LoadXxxExplorer routine, and Home docks PnlMain1.
' LoadMenus fetches the menu structure into mdsMenuLoad before calling AddItems, which reads that
' field while recursively building submenus and mirroring disabled entries onto PnlMain1's items
' and the form's maintenance items.
Option Explicit On
Imports System.IO
Imports CalnoRix.Utilities
Imports TradEConnectDC
Imports TradEConnectUC

Partial Public Class frmMain
  Inherits System.Windows.Forms.Form

#Region "UI Control Members"

#End Region

#Region "Internal Store"
#End Region


#Region "Member Functions"
  ''' <summary>
  ''' Unlike AfterSelect, this marks the node Checked before dispatching, so the check stays even if
  ''' the view it opens throws.
  ''' </summary>
  Private Sub mtvMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mtvMenu.Click
    Try
      Dim Control As Control
      ' Click re-opens the selected node when it is clicked again; a click on another node comes
      ' before the selection moves (SelectedNode is still the old one) and is AfterSelect's to open.
      If mtvMenu.GetNodeAt(mtvMenu.PointToClient(MousePosition)) IsNot mtvMenu.SelectedNode Then Exit Sub
      ' Gray nodes do nothing, and they are not even checked.
      If CType(mtvMenu.SelectedNode, TreeNode).ForeColor <> Color.Gray Then
        CType(mtvMenu.SelectedNode, TreeNode).Checked = True
        ' Dispatch compares the exact node text, so a node whose text matches no case is checked
        ' but opens nothing. Renaming a tree node means changing this list and the identical list
        ' in mtvMenu_AfterSelect.
        Select Case mtvMenu.SelectedNode.Text
          Case "In Payment", "In Non Payment", "Outward", "Transhipment/Movement", "Stand-alone Certificate Of Origin"
            ' Walks every UserControl or PaneRight in Panel1. PnlMessage1 is loaded and docked,
            ' and each other pane is passed to UnDockPanel as both of its arguments.
            For Each Control In Panel1.Controls
              If TypeOf Control Is UserControl Or TypeOf Control Is CalnoRix.Windows.Control.Base.PaneRight Then
                Select Case Control.Name
                  Case "PnlMessage1"
                    Select Case mtvMenu.SelectedNode.Text
                      Case "In Payment"
                        ' The page path is plain concatenation, so mstrHTMLPath must end with a
                        ' separator: for "In Payment" it is mstrHTMLPath followed by
                        ' IPTMessage.htm. With FileMode.Open a missing page throws
                        ' FileNotFoundException, so DockPanel is never reached and the Catch
                        ' reports the error.
                        mfs = New FileStream(Me.mstrHTMLPath + "IPTMessage.htm", FileMode.Open)
                        ' mfs is a form-level field, and each section click replaces it with a
                        ' stream opened on the newly chosen page.
                        Me.PnlMessage1.HTMLFile = mfs
                        PnlMessage1.Browse()
                        DockPanel(PnlMessage1)
                      Case "In Non Payment"
                        mfs = New FileStream(Me.mstrHTMLPath + "INPMessage.htm", FileMode.Open)
                        Me.PnlMessage1.HTMLFile = mfs
                        PnlMessage1.Browse()
                        DockPanel(PnlMessage1)
                      Case "Outward"
                        mfs = New FileStream(Me.mstrHTMLPath + "OUTMessage.htm", FileMode.Open)
                        Me.PnlMessage1.HTMLFile = mfs
                        PnlMessage1.Browse()
                        DockPanel(PnlMessage1)
                      Case "Transhipment/Movement"
                        mfs = New FileStream(Me.mstrHTMLPath + "TNPMessage.htm", FileMode.Open)
                        Me.PnlMessage1.HTMLFile = mfs
                        PnlMessage1.Browse()
                        DockPanel(PnlMessage1)
                      Case "Stand-alone Certificate Of Origin"
                        mfs = New FileStream(Me.mstrHTMLPath + "COOMessage.htm", FileMode.Open)
                        Me.PnlMessage1.HTMLFile = mfs
                        PnlMessage1.Browse()
                        DockPanel(PnlMessage1)
                      Case Else
                        UnDockPanel(PnlMessage1, Control)
                        Exit Select
                    End Select
                  Case Else
                    UnDockPanel(Control, Control)
                End Select
              End If
            Next
            Exit Select
          ' Node texts must match these strings character for character, including the spaces
          ' inside the parentheses.
          Case "IPTDEC - Declaration ( Partly Completed/Completed/Sent )"
            LoadIPTDecExplorer()
            Exit Select
          Case "IPTUPD - Update Declaration ( Amendment/Refund/Cancellation/A.R )"
            LoadIPTUpdExplorer()
            Exit Select
          Case "IPTPMT - Permit"
            LoadIPTPmtExplorer()
            Exit Select
          Case "IPTUPT - Update Permit ( Amendment/Refund/Cancellation/A.R )"
            LoadIPTUptExplorer()
            Exit Select
          Case "INPDEC - Declaration ( Partly Completed/Completed/Sent )"
            LoadINPDecExplorer()
            Exit Select
          Case "INPUPD - Update Declaration ( Amendment/Cancellation )"
            LoadINPUpdExplorer()
            Exit Select
          Case "INPPMT - Permit"
            LoadINPPmtExplorer()
            Exit Select
          Case "INPUPT - Update Permit ( Amendment/Cancellation )"
            LoadINPUptExplorer()
            Exit Select
          Case "OUTDEC - Declaration ( Partly Completed/Completed/Sent )"
            LoadOUTDecExplorer()
            Exit Select
          Case "OUTUPD - Update Declaration ( Amendment/Cancellation )"
            LoadOUTUpdExplorer()
            Exit Select
          Case "OUTPMT - Permit"
            LoadOUTPmtExplorer()
            Exit Select
          Case "OUTUPT - Update Permit ( Amendment/Cancellation )"
            LoadOUTUptExplorer()
            Exit Select
          Case "TNPDEC - Declaration ( Partly Completed/Completed/Sent )"
            LoadTNPDecExplorer()
            Exit Select
          Case "TNPUPD - Update Declaration ( Amendment/Cancellation )"
            LoadTNPUpdExplorer()
            Exit Select
          Case "TNPPMT - Permit"
            LoadTNPPmtExplorer()
            Exit Select
          Case "TNPUPT - Update Permit ( Amendment/Cancellation )"
            LoadTNPUptExplorer()
            Exit Select
          Case "COODEC - C.O Declaration ( Partly Completed/Completed/Sent )"
            LoadCOODecExplorer()
            Exit Select
          Case "COODCI - C.O Permit"
            LoadCOODciExplorer()
            Exit Select
          Case "Home"
            DockPanel(PnlMain1)
            FlushMemory()
        End Select
      Else
        Exit Sub
      End If
    Catch ex As Exception
      ' The error is shown to the user and always recorded through ErrorDatabase. It is also
      ' written to CalnoRixExceptionEvent, but only when the Windows user is in the Administrator
      ' role. The same pattern closes every method here.
      MessageBox.Show("TradeConnect Error: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
      If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) = True Then
        Call CalnoRixExceptionEvent.Log(ex)
      End If
      Call ErrorDatabase.LogException(ex)

    End Try
  End Sub

  ''' <summary>
  ''' Runs whenever the selection moves to a node, whether by mouse, keyboard or code, and opens
  ''' that node's view through the same text dispatch as mtvMenu_Click.
  ''' </summary>
  Private Sub mtvMenu_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles mtvMenu.AfterSelect
    Try
      Dim Control As Control
      ' e.Node is the newly selected node. A gray one exits before the Checked line at the end, so
      ' it is not checked here.
      If CType(e.Node, TreeNode).ForeColor <> Color.Gray Then
        Select Case e.Node.Text
          Case "In Payment", "In Non Payment", "Outward", "Transhipment/Movement", "Stand-alone Certificate Of Origin"
            For Each Control In Panel1.Controls
              If TypeOf Control Is UserControl Or TypeOf Control Is CalnoRix.Windows.Control.Base.PaneRight Then
                Select Case Control.Name
                  Case "PnlMessage1"
                    Select Case e.Node.Text
                      Case "In Payment"
                        mfs = New FileStream(Me.mstrHTMLPath + "IPTMessage.htm", FileMode.Open)
                        Me.PnlMessage1.HTMLFile = mfs
                        PnlMessage1.Browse()
                        DockPanel(PnlMessage1)
                      Case "In Non Payment"
                        mfs = New FileStream(Me.mstrHTMLPath + "INPMessage.htm", FileMode.Open)
                        Me.PnlMessage1.HTMLFile = mfs
                        PnlMessage1.Browse()
                        DockPanel(PnlMessage1)
                      Case "Outward"
                        mfs = New FileStream(Me.mstrHTMLPath + "OUTMessage.htm", FileMode.Open)
                        Me.PnlMessage1.HTMLFile = mfs
                        PnlMessage1.Browse()
                        DockPanel(PnlMessage1)
                      Case "Transhipment/Movement"
                        mfs = New FileStream(Me.mstrHTMLPath + "TNPMessage.htm", FileMode.Open)
                        Me.PnlMessage1.HTMLFile = mfs
                        PnlMessage1.Browse()
                        DockPanel(PnlMessage1)
                      Case "Stand-alone Certificate Of Origin"
                        mfs = New FileStream(Me.mstrHTMLPath + "COOMessage.htm", FileMode.Open)
                        Me.PnlMessage1.HTMLFile = mfs
                        PnlMessage1.Browse()
                        DockPanel(PnlMessage1)
                      Case Else
                        UnDockPanel(PnlMessage1, Control)
                        Exit Select
                    End Select
                  Case Else
                    UnDockPanel(Control, Control)
                End Select
              End If
            Next
            Exit Select
          Case "IPTDEC - Declaration ( Partly Completed/Completed/Sent )"
            LoadIPTDecExplorer()
            Exit Select
          Case "IPTUPD - Update Declaration ( Amendment/Refund/Cancellation/A.R )"
            LoadIPTUpdExplorer()
            Exit Select
          Case "IPTPMT - Permit"
            LoadIPTPmtExplorer()
            Exit Select
          Case "IPTUPT - Update Permit ( Amendment/Refund/Cancellation/A.R )"
            LoadIPTUptExplorer()
            Exit Select
          Case "INPDEC - Declaration ( Partly Completed/Completed/Sent )"
            LoadINPDecExplorer()
            Exit Select
          Case "INPUPD - Update Declaration ( Amendment/Cancellation )"
            LoadINPUpdExplorer()
            Exit Select
          Case "INPPMT - Permit"
            LoadINPPmtExplorer()
            Exit Select
          Case "INPUPT - Update Permit ( Amendment/Cancellation )"
            LoadINPUptExplorer()
            Exit Select
          Case "OUTDEC - Declaration ( Partly Completed/Completed/Sent )"
            LoadOUTDecExplorer()
            Exit Select
          Case "OUTUPD - Update Declaration ( Amendment/Cancellation )"
            LoadOUTUpdExplorer()
            Exit Select
          Case "OUTPMT - Permit"
            LoadOUTPmtExplorer()
            Exit Select
          Case "OUTUPT - Update Permit ( Amendment/Cancellation )"
            LoadOUTUptExplorer()
            Exit Select
          Case "TNPDEC - Declaration ( Partly Completed/Completed/Sent )"
            LoadTNPDecExplorer()
            Exit Select
          Case "TNPUPD - Update Declaration ( Amendment/Cancellation )"
            LoadTNPUpdExplorer()
            Exit Select
          Case "TNPPMT - Permit"
            LoadTNPPmtExplorer()
            Exit Select
          Case "TNPUPT - Update Permit ( Amendment/Cancellation )"
            LoadTNPUptExplorer()
            Exit Select
          Case "COODEC - C.O Declaration ( Partly Completed/Completed/Sent )"
            LoadCOODecExplorer()
            Exit Select
          Case "COODCI - C.O Permit"
            LoadCOODciExplorer()
            Exit Select
          Case "Home"
            ' Home makes PnlMain1 visible before docking it, a step that the Home branch of
            ' mtvMenu_Click leaves out.
            PnlMain1.Visible = True
            DockPanel(PnlMain1)
            FlushMemory()
        End Select

      Else
        Exit Sub
      End If

      ' The node is checked only after its view has opened. This line reads mtvMenu.SelectedNode
      ' rather than e.Node, so if a Load routine changed the selection, the newer node is the one
      ' checked.
      CType(mtvMenu.SelectedNode, TreeNode).Checked = True
    Catch ex As Exception
      ' An exception anywhere above also skips the Checked line, so the node stays unchecked.
      MessageBox.Show("TradeConnect Error: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
      If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) = True Then
        Call CalnoRixExceptionEvent.Log(ex)
      End If
      Call ErrorDatabase.LogException(ex)

    End Try
  End Sub

  ''' <summary>
  ''' Builds the top level of mnuTradEConnect from the menu table for the current account type,
  ''' handing each top-level row to AddItems to build its submenus.
  ''' </summary>
  Private Sub LoadMenus()
    Try
      Dim dvList As DataView
      Dim drvList As DataRowView
      Dim objMenu As UIMenu
      Dim strSort As String
      Dim mnuNew As System.Windows.Forms.MenuItem

      ' The structure is kept in mdsMenuLoad because every recursive AddItems call reads that same
      ' DataSet, so this assignment must come before any AddItems call.
      objMenu = UIMenu.getInstance
      mdsMenuLoad = objMenu.GetMenuStructure(AppPublicVariables.pstrAccountType)
      dvList = New DataView(mdsMenuLoad.Tables(0))
      strSort = ""
      strSort = AppPublicVariables.pstrUserID

      ' Rows with a null Menu_Under_ID are the roots. No Sort is set, so top-level menus appear in
      ' the table's row order, while AddItems orders submenus by Menu_Order.
      dvList.RowFilter = "Menu_Under_ID is null"
      dvList.RowStateFilter = DataViewRowState.CurrentRows

      For Each drvList In dvList
        mnuNew = New System.Windows.Forms.MenuItem(Convert.ToString(drvList("menu_caption")))
        ' Here the enabled value is converted implicitly to Boolean, whereas AddItems compares it
        ' with 0. A DBNull value throws, and the Catch then stops adding the remaining top-level
        ' menus.
        mnuNew.Enabled = drvList("enabled")
        ' The whole subtree is built before the item joins the menu bar. Top-level items get no
        ' Click handler; only items created in AddItems are wired to mnuTradEConnect_Click.
        Call AddItems(mnuNew, Convert.ToInt32(drvList("menu_id")))
        Me.mnuTradEConnect.MenuItems.Add(mnuNew)
      Next
    Catch ex As Exception
      ' Items already added to mnuTradEConnect before the failure stay in place.
      MessageBox.Show("TradeConnect Error: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
      If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) = True Then
        Call CalnoRixExceptionEvent.Log(ex)
      End If
      Call ErrorDatabase.LogException(ex)

    End Try
  End Sub

  ''' <summary>
  ''' Recursively adds the children of row intMenuID under mnuTop, depth first. The Try sits inside
  ''' each call, so a failure in a nested level is reported there and the caller carries on with its
  ''' next sibling. A failure at this level ends this level's loop, so later siblings are not added.
  ''' </summary>
  Private Sub AddItems(ByVal mnuTop As System.Windows.Forms.MenuItem, ByVal intMenuID As Integer)
    Dim dvListInner As DataView
    Dim drvListInner As DataRowView
    ' A fresh DataView per call keeps this level's filter and sort apart from the caller's view,
    ' which is still being iterated.
    dvListInner = New DataView(Me.mdsMenuLoad.Tables(0))

    Dim mnuNew As System.Windows.Forms.MenuItem
    Try
      ' For intMenuID 12 the filter is "menu_under_id = 12". A leaf row matches nothing, so Count
      ' is 0 and the recursion stops there.
      dvListInner.RowFilter = "menu_under_id = " & intMenuID
      dvListInner.RowStateFilter = DataViewRowState.CurrentRows
      If dvListInner.Count > 0 Then
        dvListInner.Sort = "Menu_Order ASC"
        For Each drvListInner In dvListInner
          mnuNew = New System.Windows.Forms.MenuItem(Convert.ToString(drvListInner("menu_caption")))

          If drvListInner("menu_shortcut").ToString <> String.Empty Then
            ' The shortcut text is parsed as a member name of System.Windows.Forms.Shortcut, so
            ' "CtrlS" becomes Shortcut.CtrlS. A name outside the enum throws ArgumentException and
            ' ends this level's loop through the Catch.
            mnuNew.Shortcut = [Enum].Parse(GetType(System.Windows.Forms.Shortcut), Convert.ToString(drvListInner("menu_shortcut")))
          End If
          ' Any nonzero value enables the item, while DBNull makes Convert.ToInt32 throw.
          If Convert.ToInt32(drvListInner("enabled")) = 0 Then
            mnuNew.Enabled = False
          Else
            mnuNew.Enabled = True

          End If
          ' Recursing before AddHandler and Add means the child's whole submenu exists by the time
          ' it is attached. The handler is added to items with and without submenus alike.
          AddItems(mnuNew, Convert.ToInt32(drvListInner("menu_id")))
          AddHandler mnuNew.Click, AddressOf Me.mnuTradEConnect_Click
          mnuTop.MenuItems.Add(mnuNew)
          ' These checks mirror disabled menu rights onto PnlMain1's items and the form's
          ' maintenance items. Captions must match exactly, including the & mnemonic marker. Only
          ' the disabled case acts, so this code switches those items off but never back on.
          If mnuNew.Text = "&IPTDEC - In Payment Declaration" And mnuNew.Enabled = False Then
            ' The PnlMain1 item also takes over the menu caption, ampersand included.
            Me.PnlMain1.IPTDEC.Text = mnuNew.Text
            Me.PnlMain1.IPTDEC.Enabled = False
          End If

          If mnuNew.Text = "I&NPDEC - In Non Payment Declaration" And mnuNew.Enabled = False Then
            Me.PnlMain1.InnonpaymentToolStripMenuItem1.Text = mnuNew.Text
            Me.PnlMain1.InnonpaymentToolStripMenuItem1.Enabled = False
          End If

          If mnuNew.Text = "&OUTDEC - Outward Declaration" And mnuNew.Enabled = False Then
            Me.PnlMain1.OutwardToolStripMenuItem1.Text = mnuNew.Text
            Me.PnlMain1.OutwardToolStripMenuItem1.Enabled = False
          End If

          If mnuNew.Text = "&TNPDEC - Transhipment/Movement Declaration" And mnuNew.Enabled = False Then
            Me.PnlMain1.TranshipmentMovementToolStripMenuItem1.Text = mnuNew.Text
            Me.PnlMain1.TranshipmentMovementToolStripMenuItem1.Enabled = False
          End If

          If mnuNew.Text = "&COODEC - Stand-alone Certificate of Origin Declaration" And mnuNew.Enabled = False Then
            Me.PnlMain1.StandaloneCertificateOfOriginToolStripMenuItem.Text = mnuNew.Text
            Me.PnlMain1.StandaloneCertificateOfOriginToolStripMenuItem.Enabled = False
          End If

          If mnuNew.Text = "&IPTUPD - In Payment Permit Amendment" And mnuNew.Enabled = False Then
            Me.PnlMain1.AmendmentIPTUPDToolStripMenuItem.Text = mnuNew.Text
            Me.PnlMain1.AmendmentIPTUPDToolStripMenuItem.Enabled = False
          End If

          If mnuNew.Text = "I&NPUPD - In Non Payment Permit Amendment" And mnuNew.Enabled = False Then
            Me.PnlMain1.AmendmentINPUPDToolStripMenuItem1.Text = mnuNew.Text
            Me.PnlMain1.AmendmentINPUPDToolStripMenuItem1.Enabled = False
          End If

          If mnuNew.Text = "&OUTUPD - Outward Permit Amendment" And mnuNew.Enabled = False Then
            Me.PnlMain1.AmendmentOUTUPDToolStripMenuItem2.Text = mnuNew.Text
            Me.PnlMain1.AmendmentOUTUPDToolStripMenuItem2.Enabled = False
          End If

          If mnuNew.Text = "&TNPUPD - Transhipment/Movement Permit Amendment" And mnuNew.Enabled = False Then
            Me.PnlMain1.AmendmentTNPUPDToolStripMenuItem3.Text = mnuNew.Text
            Me.PnlMain1.AmendmentTNPUPDToolStripMenuItem3.Enabled = False
          End If

          If mnuNew.Text = "&IPTUPD - In Payment Permit Refund" And mnuNew.Enabled = False Then
            Me.PnlMain1.RefundIPTUPDToolStripMenuItem.Text = mnuNew.Text
            Me.PnlMain1.RefundIPTUPDToolStripMenuItem.Enabled = False
          End If

          If mnuNew.Text = "&IPTUPD - In Payment Permit Amendment and Refund" And mnuNew.Enabled = False Then
            Me.PnlMain1.InPaymentAmendmentAndRefundToolStripMenuItem.Text = mnuNew.Text
            Me.PnlMain1.InPaymentAmendmentAndRefundToolStripMenuItem.Enabled = False
          End If

          If mnuNew.Text = "&IPTUPD - In Payment Permit Cancellation" And mnuNew.Enabled = False Then
            Me.PnlMain1.CancellationIPTUPDToolStripMenuItem.Text = mnuNew.Text
            Me.PnlMain1.CancellationIPTUPDToolStripMenuItem.Enabled = False
          End If

          If mnuNew.Text = "I&NPUPD - In Non Payment Permit Cancellation" And mnuNew.Enabled = False Then
            Me.PnlMain1.CancellationINPUPDToolStripMenuItem1.Text = mnuNew.Text
            Me.PnlMain1.CancellationINPUPDToolStripMenuItem1.Enabled = False
          End If

          If mnuNew.Text = "&OUTUPD - Outward Permit Cancellation" And mnuNew.Enabled = False Then
            Me.PnlMain1.CancellationOUTUPDToolStripMenuItem2.Text = mnuNew.Text
            Me.PnlMain1.CancellationOUTUPDToolStripMenuItem2.Enabled = False
          End If

          If mnuNew.Text = "&TNPUPD - Transhipment Permit Cancellation" And mnuNew.Enabled = False Then
            Me.PnlMain1.CancellationTNPUPDToolStripMenuItem.Text = mnuNew.Text
            Me.PnlMain1.CancellationTNPUPDToolStripMenuItem.Enabled = False
          End If

          ' The maintenance items only have their Enabled state changed; their text is left as it
          ' is.
          If mnuNew.Text = "&Archive/Restore" And mnuNew.Enabled = False Then
            Me.tsmItemArchiveRestorePermit.Enabled = False
          End If

          If mnuNew.Text = "&Database Backup/Tuning" And mnuNew.Enabled = False Then
            Me.tsmItemDatabaseBackup.Enabled = False
          End If

          If mnuNew.Text = "&Deletion By Date" And mnuNew.Enabled = False Then
            Me.tsmItemPermitDeletion.Enabled = False
          End If


        Next

      End If
    Catch ex As Exception
      ' Each recursion level has its own Catch, so several bad rows at different levels can each
      ' raise a separate message box.
      MessageBox.Show("TradeConnect Error: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
      If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) = True Then
        Call CalnoRixExceptionEvent.Log(ex)
      End If
      Call ErrorDatabase.LogException(ex)

    End Try
  End Sub
#End Region

End Class
