<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class pnlMain
#Region " Windows.Forms Class Composition Designer generated code "

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows.Forms Class Composition Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents DeclarationEntry As System.Windows.Forms.PictureBox
    Friend WithEvents OutTray As System.Windows.Forms.PictureBox
    Friend WithEvents ReceivedDeclaration As System.Windows.Forms.PictureBox
    Friend WithEvents InTray As System.Windows.Forms.PictureBox
    Friend WithEvents lblDeclarationEntry As CalnoRix.Windows.Control.Base.PaneCaption
    Friend WithEvents lblOutTray As CalnoRix.Windows.Control.Base.PaneCaption
    Friend WithEvents lblReceivedDeclaration As CalnoRix.Windows.Control.Base.PaneCaption
    Friend WithEvents lblInTray As CalnoRix.Windows.Control.Base.PaneCaption
    Friend WithEvents lblDeclarationMain As CalnoRix.Windows.Control.Base.PaneCaption
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents cmsCreateNew As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents NewDeclarationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents IPTDEC As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InnonpaymentToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OutwardToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TranshipmentMovementToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StandaloneCertificateOfOriginToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UpdatePermitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AmendmentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RefundToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CancellationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AmendmentIPTUPDToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AmendmentINPUPDToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AmendmentOUTUPDToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AmendmentTNPUPDToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RefundIPTUPDToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CancellationIPTUPDToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CancellationINPUPDToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CancellationOUTUPDToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CancellationTNPUPDToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AnimatedCaption As CalnoRix.Windows.Control.Base.PaneCaption
    Friend WithEvents tmrRotate As System.Windows.Forms.Timer
    Friend WithEvents AmendmentRefundToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InPaymentAmendmentAndRefundToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmsInTray As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents PrintByUserIDToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrintByMailBoxIDToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblAHTNInfo As System.Windows.Forms.Label
    Friend WithEvents PnlAHTNInfo As System.Windows.Forms.Panel
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.lblDeclarationEntry = New CalnoRix.Windows.Control.Base.PaneCaption
        Me.cmsCreateNew = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.NewDeclarationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.IPTDEC = New System.Windows.Forms.ToolStripMenuItem
        Me.InnonpaymentToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.OutwardToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.TranshipmentMovementToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.StandaloneCertificateOfOriginToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.UpdatePermitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AmendmentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AmendmentIPTUPDToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AmendmentINPUPDToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.AmendmentOUTUPDToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.AmendmentTNPUPDToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem
        Me.RefundToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RefundIPTUPDToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AmendmentRefundToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.InPaymentAmendmentAndRefundToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CancellationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CancellationIPTUPDToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CancellationINPUPDToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.CancellationOUTUPDToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.CancellationTNPUPDToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.lblOutTray = New CalnoRix.Windows.Control.Base.PaneCaption
        Me.lblReceivedDeclaration = New CalnoRix.Windows.Control.Base.PaneCaption
        Me.lblInTray = New CalnoRix.Windows.Control.Base.PaneCaption
        Me.cmsInTray = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.PrintByUserIDToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PrintByMailBoxIDToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.lblDeclarationMain = New CalnoRix.Windows.Control.Base.PaneCaption
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.InTray = New System.Windows.Forms.PictureBox
        Me.ReceivedDeclaration = New System.Windows.Forms.PictureBox
        Me.OutTray = New System.Windows.Forms.PictureBox
        Me.DeclarationEntry = New System.Windows.Forms.PictureBox
        Me.AnimatedCaption = New CalnoRix.Windows.Control.Base.PaneCaption
        Me.tmrRotate = New System.Windows.Forms.Timer(Me.components)
        Me.lblAHTNInfo = New System.Windows.Forms.Label
        Me.PnlAHTNInfo = New System.Windows.Forms.Panel
        Me.cmsCreateNew.SuspendLayout()
        Me.cmsInTray.SuspendLayout()
        CType(Me.InTray, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ReceivedDeclaration, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OutTray, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DeclarationEntry, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PnlAHTNInfo.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblDeclarationEntry
        '
        Me.lblDeclarationEntry.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        Me.lblDeclarationEntry.Caption = "1. Create New"
        Me.lblDeclarationEntry.ContextMenuStrip = Me.cmsCreateNew
        Me.lblDeclarationEntry.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblDeclarationEntry.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblDeclarationEntry.Location = New System.Drawing.Point(3, 300)
        Me.lblDeclarationEntry.Name = "lblDeclarationEntry"
        Me.lblDeclarationEntry.Size = New System.Drawing.Size(160, 38)
        Me.lblDeclarationEntry.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.lblDeclarationEntry, "Create New Declaration.")
        '
        'cmsCreateNew
        '
        Me.cmsCreateNew.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewDeclarationToolStripMenuItem, Me.UpdatePermitToolStripMenuItem})
        Me.cmsCreateNew.Name = "ContextMenuStrip1"
        Me.cmsCreateNew.Size = New System.Drawing.Size(162, 48)
        '
        'NewDeclarationToolStripMenuItem
        '
        Me.NewDeclarationToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.IPTDEC, Me.InnonpaymentToolStripMenuItem1, Me.OutwardToolStripMenuItem1, Me.TranshipmentMovementToolStripMenuItem1, Me.StandaloneCertificateOfOriginToolStripMenuItem})
        Me.NewDeclarationToolStripMenuItem.Name = "NewDeclarationToolStripMenuItem"
        Me.NewDeclarationToolStripMenuItem.Size = New System.Drawing.Size(161, 22)
        Me.NewDeclarationToolStripMenuItem.Text = "New Declaration"
        '
        'IPTDEC
        '
        Me.IPTDEC.Name = "IPTDEC"
        Me.IPTDEC.Size = New System.Drawing.Size(245, 22)
        Me.IPTDEC.Text = "In Payment"
        '
        'InnonpaymentToolStripMenuItem1
        '
        Me.InnonpaymentToolStripMenuItem1.Name = "InnonpaymentToolStripMenuItem1"
        Me.InnonpaymentToolStripMenuItem1.Size = New System.Drawing.Size(245, 22)
        Me.InnonpaymentToolStripMenuItem1.Text = "In Non Payment"
        '
        'OutwardToolStripMenuItem1
        '
        Me.OutwardToolStripMenuItem1.Name = "OutwardToolStripMenuItem1"
        Me.OutwardToolStripMenuItem1.Size = New System.Drawing.Size(245, 22)
        Me.OutwardToolStripMenuItem1.Text = "Outward"
        '
        'TranshipmentMovementToolStripMenuItem1
        '
        Me.TranshipmentMovementToolStripMenuItem1.Name = "TranshipmentMovementToolStripMenuItem1"
        Me.TranshipmentMovementToolStripMenuItem1.Size = New System.Drawing.Size(245, 22)
        Me.TranshipmentMovementToolStripMenuItem1.Text = "Transhipment/Movement"
        '
        'StandaloneCertificateOfOriginToolStripMenuItem
        '
        Me.StandaloneCertificateOfOriginToolStripMenuItem.Name = "StandaloneCertificateOfOriginToolStripMenuItem"
        Me.StandaloneCertificateOfOriginToolStripMenuItem.Size = New System.Drawing.Size(245, 22)
        Me.StandaloneCertificateOfOriginToolStripMenuItem.Text = "Stand-alone Certificate of Origin"
        '
        'UpdatePermitToolStripMenuItem
        '
        Me.UpdatePermitToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AmendmentToolStripMenuItem, Me.RefundToolStripMenuItem, Me.AmendmentRefundToolStripMenuItem, Me.CancellationToolStripMenuItem})
        Me.UpdatePermitToolStripMenuItem.Name = "UpdatePermitToolStripMenuItem"
        Me.UpdatePermitToolStripMenuItem.Size = New System.Drawing.Size(161, 22)
        Me.UpdatePermitToolStripMenuItem.Text = "Update Permit"
        '
        'AmendmentToolStripMenuItem
        '
        Me.AmendmentToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AmendmentIPTUPDToolStripMenuItem, Me.AmendmentINPUPDToolStripMenuItem1, Me.AmendmentOUTUPDToolStripMenuItem2, Me.AmendmentTNPUPDToolStripMenuItem3})
        Me.AmendmentToolStripMenuItem.Name = "AmendmentToolStripMenuItem"
        Me.AmendmentToolStripMenuItem.Size = New System.Drawing.Size(182, 22)
        Me.AmendmentToolStripMenuItem.Text = "Amendment"
        '
        'AmendmentIPTUPDToolStripMenuItem
        '
        Me.AmendmentIPTUPDToolStripMenuItem.Name = "AmendmentIPTUPDToolStripMenuItem"
        Me.AmendmentIPTUPDToolStripMenuItem.Size = New System.Drawing.Size(335, 22)
        Me.AmendmentIPTUPDToolStripMenuItem.Text = "IPTUPD - In Payment Amendment "
        '
        'AmendmentINPUPDToolStripMenuItem1
        '
        Me.AmendmentINPUPDToolStripMenuItem1.Name = "AmendmentINPUPDToolStripMenuItem1"
        Me.AmendmentINPUPDToolStripMenuItem1.Size = New System.Drawing.Size(335, 22)
        Me.AmendmentINPUPDToolStripMenuItem1.Text = "INPUPD - In Non Payment Amendment "
        '
        'AmendmentOUTUPDToolStripMenuItem2
        '
        Me.AmendmentOUTUPDToolStripMenuItem2.Name = "AmendmentOUTUPDToolStripMenuItem2"
        Me.AmendmentOUTUPDToolStripMenuItem2.Size = New System.Drawing.Size(335, 22)
        Me.AmendmentOUTUPDToolStripMenuItem2.Text = "OUTUPD - Outward Amendment "
        '
        'AmendmentTNPUPDToolStripMenuItem3
        '
        Me.AmendmentTNPUPDToolStripMenuItem3.Name = "AmendmentTNPUPDToolStripMenuItem3"
        Me.AmendmentTNPUPDToolStripMenuItem3.Size = New System.Drawing.Size(335, 22)
        Me.AmendmentTNPUPDToolStripMenuItem3.Text = "TNPUPD - Transhipment/Movement Amendment"
        '
        'RefundToolStripMenuItem
        '
        Me.RefundToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RefundIPTUPDToolStripMenuItem})
        Me.RefundToolStripMenuItem.Name = "RefundToolStripMenuItem"
        Me.RefundToolStripMenuItem.Size = New System.Drawing.Size(182, 22)
        Me.RefundToolStripMenuItem.Text = "Refund"
        '
        'RefundIPTUPDToolStripMenuItem
        '
        Me.RefundIPTUPDToolStripMenuItem.Name = "RefundIPTUPDToolStripMenuItem"
        Me.RefundIPTUPDToolStripMenuItem.Size = New System.Drawing.Size(225, 22)
        Me.RefundIPTUPDToolStripMenuItem.Text = "IPTUPD - In Payment Refund"
        '
        'AmendmentRefundToolStripMenuItem
        '
        Me.AmendmentRefundToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.InPaymentAmendmentAndRefundToolStripMenuItem})
        Me.AmendmentRefundToolStripMenuItem.Name = "AmendmentRefundToolStripMenuItem"
        Me.AmendmentRefundToolStripMenuItem.Size = New System.Drawing.Size(182, 22)
        Me.AmendmentRefundToolStripMenuItem.Text = "Amendment Refund"
        '
        'InPaymentAmendmentAndRefundToolStripMenuItem
        '
        Me.InPaymentAmendmentAndRefundToolStripMenuItem.Name = "InPaymentAmendmentAndRefundToolStripMenuItem"
        Me.InPaymentAmendmentAndRefundToolStripMenuItem.Size = New System.Drawing.Size(318, 22)
        Me.InPaymentAmendmentAndRefundToolStripMenuItem.Text = "IPTUPD - In Payment Amendment and Refund"
        '
        'CancellationToolStripMenuItem
        '
        Me.CancellationToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CancellationIPTUPDToolStripMenuItem, Me.CancellationINPUPDToolStripMenuItem1, Me.CancellationOUTUPDToolStripMenuItem2, Me.CancellationTNPUPDToolStripMenuItem})
        Me.CancellationToolStripMenuItem.Name = "CancellationToolStripMenuItem"
        Me.CancellationToolStripMenuItem.Size = New System.Drawing.Size(182, 22)
        Me.CancellationToolStripMenuItem.Text = "Cancellation"
        '
        'CancellationIPTUPDToolStripMenuItem
        '
        Me.CancellationIPTUPDToolStripMenuItem.Name = "CancellationIPTUPDToolStripMenuItem"
        Me.CancellationIPTUPDToolStripMenuItem.Size = New System.Drawing.Size(337, 22)
        Me.CancellationIPTUPDToolStripMenuItem.Text = "IPTUPD - In Payment Cancellation"
        '
        'CancellationINPUPDToolStripMenuItem1
        '
        Me.CancellationINPUPDToolStripMenuItem1.Name = "CancellationINPUPDToolStripMenuItem1"
        Me.CancellationINPUPDToolStripMenuItem1.Size = New System.Drawing.Size(337, 22)
        Me.CancellationINPUPDToolStripMenuItem1.Text = "INPUPD - In Non Payment Cancellation"
        '
        'CancellationOUTUPDToolStripMenuItem2
        '
        Me.CancellationOUTUPDToolStripMenuItem2.Name = "CancellationOUTUPDToolStripMenuItem2"
        Me.CancellationOUTUPDToolStripMenuItem2.Size = New System.Drawing.Size(337, 22)
        Me.CancellationOUTUPDToolStripMenuItem2.Text = "OUTUPD - Outward Cancellation"
        '
        'CancellationTNPUPDToolStripMenuItem
        '
        Me.CancellationTNPUPDToolStripMenuItem.Name = "CancellationTNPUPDToolStripMenuItem"
        Me.CancellationTNPUPDToolStripMenuItem.Size = New System.Drawing.Size(337, 22)
        Me.CancellationTNPUPDToolStripMenuItem.Text = "TNPUPD - Transhipment/Movement Cancellation "
        '
        'lblOutTray
        '
        Me.lblOutTray.Caption = "2. Send Declaration"
        Me.lblOutTray.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblOutTray.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblOutTray.Location = New System.Drawing.Point(169, 300)
        Me.lblOutTray.Name = "lblOutTray"
        Me.lblOutTray.Size = New System.Drawing.Size(160, 38)
        Me.lblOutTray.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.lblOutTray, "Send Declaration")
        '
        'lblReceivedDeclaration
        '
        Me.lblReceivedDeclaration.Caption = "3. Receive Permits"
        Me.lblReceivedDeclaration.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblReceivedDeclaration.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblReceivedDeclaration.Location = New System.Drawing.Point(335, 503)
        Me.lblReceivedDeclaration.Name = "lblReceivedDeclaration"
        Me.lblReceivedDeclaration.Size = New System.Drawing.Size(160, 38)
        Me.lblReceivedDeclaration.TabIndex = 6
        Me.ToolTip1.SetToolTip(Me.lblReceivedDeclaration, "Receive (Inbox/Archive) Permit(s).")
        '
        'lblInTray
        '
        Me.lblInTray.Caption = "4. Print Permits/Status"
        Me.lblInTray.ContextMenuStrip = Me.cmsInTray
        Me.lblInTray.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblInTray.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInTray.Location = New System.Drawing.Point(501, 503)
        Me.lblInTray.Name = "lblInTray"
        Me.lblInTray.Size = New System.Drawing.Size(180, 38)
        Me.lblInTray.TabIndex = 7
        Me.ToolTip1.SetToolTip(Me.lblInTray, "Print the Approved Permits")
        '
        'cmsInTray
        '
        Me.cmsInTray.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PrintByUserIDToolStripMenuItem, Me.PrintByMailBoxIDToolStripMenuItem})
        Me.cmsInTray.Name = "ContextMenuStrip1"
        Me.cmsInTray.Size = New System.Drawing.Size(212, 48)
        '
        'PrintByUserIDToolStripMenuItem
        '
        Me.PrintByUserIDToolStripMenuItem.Image = My.Resources.print_16
        Me.PrintByUserIDToolStripMenuItem.Name = "PrintByUserIDToolStripMenuItem"
        Me.PrintByUserIDToolStripMenuItem.Size = New System.Drawing.Size(211, 22)
        Me.PrintByUserIDToolStripMenuItem.Text = "Print by Program &Login ID"
        '
        'PrintByMailBoxIDToolStripMenuItem
        '
        Me.PrintByMailBoxIDToolStripMenuItem.Image = My.Resources.print_16
        Me.PrintByMailBoxIDToolStripMenuItem.Name = "PrintByMailBoxIDToolStripMenuItem"
        Me.PrintByMailBoxIDToolStripMenuItem.Size = New System.Drawing.Size(211, 22)
        Me.PrintByMailBoxIDToolStripMenuItem.Text = "Print By &MailBoxID"
        '
        'lblDeclarationMain
        '
        Me.lblDeclarationMain.Caption = "iTradeConnect Permit     -  "
        Me.lblDeclarationMain.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDeclarationMain.Location = New System.Drawing.Point(3, 90)
        Me.lblDeclarationMain.Name = "lblDeclarationMain"
        Me.lblDeclarationMain.Size = New System.Drawing.Size(239, 38)
        Me.lblDeclarationMain.TabIndex = 8
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        Me.ToolTip1.ShowAlways = True
        Me.ToolTip1.Tag = ""
        Me.ToolTip1.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTip1.ToolTipTitle = "iTradeConnect:"
        '
        'InTray
        '
        Me.InTray.Cursor = System.Windows.Forms.Cursors.Hand
        Me.InTray.Image = My.Resources.InTray
        Me.InTray.Location = New System.Drawing.Point(501, 337)
        Me.InTray.Name = "InTray"
        Me.InTray.Size = New System.Drawing.Size(180, 160)
        Me.InTray.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.InTray.TabIndex = 3
        Me.InTray.TabStop = False
        Me.ToolTip1.SetToolTip(Me.InTray, "Print the Approved Permits.")
        '
        'ReceivedDeclaration
        '
        Me.ReceivedDeclaration.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ReceivedDeclaration.Image = My.Resources.ReceivingDeclaration
        Me.ReceivedDeclaration.Location = New System.Drawing.Point(335, 337)
        Me.ReceivedDeclaration.Name = "ReceivedDeclaration"
        Me.ReceivedDeclaration.Size = New System.Drawing.Size(160, 160)
        Me.ReceivedDeclaration.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.ReceivedDeclaration.TabIndex = 2
        Me.ReceivedDeclaration.TabStop = False
        Me.ToolTip1.SetToolTip(Me.ReceivedDeclaration, "Receive (Inbox/Archive) Permit(s).")
        '
        'OutTray
        '
        Me.OutTray.Cursor = System.Windows.Forms.Cursors.Hand
        Me.OutTray.Image = My.Resources.OutTray
        Me.OutTray.Location = New System.Drawing.Point(169, 134)
        Me.OutTray.Name = "OutTray"
        Me.OutTray.Size = New System.Drawing.Size(160, 160)
        Me.OutTray.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.OutTray.TabIndex = 1
        Me.OutTray.TabStop = False
        Me.ToolTip1.SetToolTip(Me.OutTray, "Send Declaration")
        '
        'DeclarationEntry
        '
        Me.DeclarationEntry.BackColor = System.Drawing.SystemColors.Control
        Me.DeclarationEntry.Cursor = System.Windows.Forms.Cursors.Hand
        Me.DeclarationEntry.Image = My.Resources.DeclarationEntry
        Me.DeclarationEntry.Location = New System.Drawing.Point(3, 134)
        Me.DeclarationEntry.Name = "DeclarationEntry"
        Me.DeclarationEntry.Size = New System.Drawing.Size(160, 160)
        Me.DeclarationEntry.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.DeclarationEntry.TabIndex = 0
        Me.DeclarationEntry.TabStop = False
        Me.ToolTip1.SetToolTip(Me.DeclarationEntry, "Create New Declaration.")
        '
        'AnimatedCaption
        '
        Me.AnimatedCaption.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AnimatedCaption.Location = New System.Drawing.Point(241, 90)
        Me.AnimatedCaption.Name = "AnimatedCaption"
        Me.AnimatedCaption.Size = New System.Drawing.Size(440, 38)
        Me.AnimatedCaption.TabIndex = 9
        '
        'tmrRotate
        '
        Me.tmrRotate.Interval = 300
        '
        'lblAHTNInfo
        '
        Me.lblAHTNInfo.AutoSize = True
        Me.lblAHTNInfo.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAHTNInfo.ForeColor = System.Drawing.Color.Red
        Me.lblAHTNInfo.Location = New System.Drawing.Point(75, 6)
        Me.lblAHTNInfo.Name = "lblAHTNInfo"
        Me.lblAHTNInfo.Size = New System.Drawing.Size(603, 14)
        Me.lblAHTNInfo.TabIndex = 10
        Me.lblAHTNInfo.Text = "TradeNet® is upgraded to use AHTN2022 will be taken effect on 19-Jun-2022(Sunday) 00:00Hrs"
        '
        'PnlAHTNInfo
        '
        Me.PnlAHTNInfo.BackColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PnlAHTNInfo.Controls.Add(Me.lblAHTNInfo)
        Me.PnlAHTNInfo.Location = New System.Drawing.Point(3, 3)
        Me.PnlAHTNInfo.Name = "PnlAHTNInfo"
        Me.PnlAHTNInfo.Size = New System.Drawing.Size(681, 27)
        Me.PnlAHTNInfo.TabIndex = 12
        '
        'pnlMain
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.PnlAHTNInfo)
        Me.Controls.Add(Me.AnimatedCaption)
        Me.Controls.Add(Me.lblDeclarationMain)
        Me.Controls.Add(Me.lblInTray)
        Me.Controls.Add(Me.lblReceivedDeclaration)
        Me.Controls.Add(Me.lblOutTray)
        Me.Controls.Add(Me.lblDeclarationEntry)
        Me.Controls.Add(Me.InTray)
        Me.Controls.Add(Me.ReceivedDeclaration)
        Me.Controls.Add(Me.OutTray)
        Me.Controls.Add(Me.DeclarationEntry)
        Me.InactiveGradientHighColor = System.Drawing.SystemColors.Window
        Me.InactiveGradientLowColor = System.Drawing.SystemColors.Window
        Me.Name = "pnlMain"
        Me.Size = New System.Drawing.Size(684, 567)
        Me.cmsCreateNew.ResumeLayout(False)
        Me.cmsInTray.ResumeLayout(False)
        CType(Me.InTray, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ReceivedDeclaration, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OutTray, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DeclarationEntry, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PnlAHTNInfo.ResumeLayout(False)
        Me.PnlAHTNInfo.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class
