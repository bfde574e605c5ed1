Option Strict Off
Option Explicit On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDBBackup
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDBBackup))
        Me.sbarBackup = New System.Windows.Forms.StatusStrip
        Me.tsCRNumber = New System.Windows.Forms.ToolStripStatusLabel
        Me.tsUserID = New System.Windows.Forms.ToolStripStatusLabel
        Me.tsDateTime = New System.Windows.Forms.ToolStripStatusLabel
        Me.bkpProgressbar = New System.Windows.Forms.ToolStripProgressBar
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.DBBackuptimer = New System.Windows.Forms.Timer(Me.components)
        Me.SaveFiledlg = New System.Windows.Forms.SaveFileDialog
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cbxAutoBackup = New System.Windows.Forms.CheckBox
        Me.cbxEnableScan = New System.Windows.Forms.CheckBox
        Me.btnBackup = New System.Windows.Forms.Button
        Me.txtDBPath = New System.Windows.Forms.TextBox
        Me.dtpScanTime = New System.Windows.Forms.DateTimePicker
        Me.btnsetDBPath = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.btnsaveSetting = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.txtMnlIndicator = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblScansTime = New System.Windows.Forms.Label
        Me.cbxUseDefault = New System.Windows.Forms.CheckBox
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.BackUpToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.RestoreToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ShrinkToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DatabaseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.FilesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PerformanceTuningToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PaneCaption2 = New CLord.Windows.Control.Base.PaneCaption
        Me.PaneCaption1 = New CLord.Windows.Control.Base.PaneCaption
        Me.sbarBackup.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'sbarBackup
        '
        Me.sbarBackup.BackColor = System.Drawing.SystemColors.Control
        Me.sbarBackup.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsCRNumber, Me.tsUserID, Me.tsDateTime, Me.bkpProgressbar})
        Me.sbarBackup.Location = New System.Drawing.Point(0, 254)
        Me.sbarBackup.Name = "sbarBackup"
        Me.sbarBackup.Size = New System.Drawing.Size(602, 22)
        Me.sbarBackup.SizingGrip = False
        Me.sbarBackup.TabIndex = 1
        '
        'tsCRNumber
        '
        Me.tsCRNumber.Margin = New System.Windows.Forms.Padding(0, 0, 30, 0)
        Me.tsCRNumber.Name = "tsCRNumber"
        Me.tsCRNumber.Size = New System.Drawing.Size(61, 22)
        Me.tsCRNumber.Text = "CR Number"
        '
        'tsUserID
        '
        Me.tsUserID.Margin = New System.Windows.Forms.Padding(0, 0, 30, 0)
        Me.tsUserID.Name = "tsUserID"
        Me.tsUserID.Size = New System.Drawing.Size(43, 22)
        Me.tsUserID.Text = "User ID"
        '
        'tsDateTime
        '
        Me.tsDateTime.Margin = New System.Windows.Forms.Padding(0, 0, 100, 0)
        Me.tsDateTime.Name = "tsDateTime"
        Me.tsDateTime.Size = New System.Drawing.Size(52, 22)
        Me.tsDateTime.Text = "DateTime"
        '
        'bkpProgressbar
        '
        Me.bkpProgressbar.Name = "bkpProgressbar"
        Me.bkpProgressbar.Size = New System.Drawing.Size(150, 16)
        '
        'FolderBrowserDialog1
        '
        Me.FolderBrowserDialog1.RootFolder = System.Environment.SpecialFolder.MyComputer
        '
        'DBBackuptimer
        '
        Me.DBBackuptimer.Interval = 1000
        '
        'SaveFiledlg
        '
        Me.SaveFiledlg.DefaultExt = "*.BAK"
        Me.SaveFiledlg.DereferenceLinks = False
        Me.SaveFiledlg.FileName = "TECSYSTEM_FULL_BACKUP"
        Me.SaveFiledlg.Filter = "BAK files (*.BAK)|*.BAK|All files (*.*)|*.*"
        Me.SaveFiledlg.InitialDirectory = "C:\"
        Me.SaveFiledlg.RestoreDirectory = True
        '
        'ToolTip1
        '
        Me.ToolTip1.AutomaticDelay = 0
        Me.ToolTip1.AutoPopDelay = 10000
        Me.ToolTip1.InitialDelay = 0
        Me.ToolTip1.IsBalloon = True
        Me.ToolTip1.ReshowDelay = 0
        Me.ToolTip1.ShowAlways = True
        Me.ToolTip1.StripAmpersands = True
        Me.ToolTip1.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTip1.ToolTipTitle = "Database Backup:"
        '
        'cbxAutoBackup
        '
        Me.cbxAutoBackup.AutoSize = True
        Me.cbxAutoBackup.BackColor = System.Drawing.Color.Transparent
        Me.cbxAutoBackup.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbxAutoBackup.Location = New System.Drawing.Point(8, 32)
        Me.cbxAutoBackup.Name = "cbxAutoBackup"
        Me.cbxAutoBackup.Size = New System.Drawing.Size(340, 17)
        Me.cbxAutoBackup.TabIndex = 0
        Me.cbxAutoBackup.Text = "Enable Auto Backup on TradeNet application exit (Recommended)"
        Me.ToolTip1.SetToolTip(Me.cbxAutoBackup, "Click here to Enable Auto Backup on application exit.." & vbCrLf)
        Me.cbxAutoBackup.UseVisualStyleBackColor = False
        '
        'cbxEnableScan
        '
        Me.cbxEnableScan.AutoSize = True
        Me.cbxEnableScan.BackColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cbxEnableScan.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbxEnableScan.Location = New System.Drawing.Point(9, 194)
        Me.cbxEnableScan.Name = "cbxEnableScan"
        Me.cbxEnableScan.Size = New System.Drawing.Size(124, 17)
        Me.cbxEnableScan.TabIndex = 6
        Me.cbxEnableScan.Text = "Enable Daily Backup "
        Me.ToolTip1.SetToolTip(Me.cbxEnableScan, "Click here to Enable Daily Backup.")
        Me.cbxEnableScan.UseVisualStyleBackColor = False
        '
        'btnBackup
        '
        Me.btnBackup.AutoSize = True
        Me.btnBackup.BackColor = System.Drawing.Color.White
        Me.btnBackup.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBackup.Location = New System.Drawing.Point(505, 32)
        Me.btnBackup.Name = "btnBackup"
        Me.btnBackup.Size = New System.Drawing.Size(88, 23)
        Me.btnBackup.TabIndex = 7
        Me.btnBackup.Text = "Manual &Backup"
        Me.ToolTip1.SetToolTip(Me.btnBackup, "Click here to Manual Backup.")
        Me.btnBackup.UseVisualStyleBackColor = False
        '
        'txtDBPath
        '
        Me.txtDBPath.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtDBPath.HideSelection = False
        Me.txtDBPath.Location = New System.Drawing.Point(8, 88)
        Me.txtDBPath.Name = "txtDBPath"
        Me.txtDBPath.ReadOnly = True
        Me.txtDBPath.Size = New System.Drawing.Size(550, 20)
        Me.txtDBPath.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.txtDBPath, "Database Backup location.")
        '
        'dtpScanTime
        '
        Me.dtpScanTime.CustomFormat = "hh:mm tt"
        Me.dtpScanTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpScanTime.Location = New System.Drawing.Point(8, 165)
        Me.dtpScanTime.Name = "dtpScanTime"
        Me.dtpScanTime.ShowUpDown = True
        Me.dtpScanTime.Size = New System.Drawing.Size(95, 20)
        Me.dtpScanTime.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.dtpScanTime, "Set your time to Enable Daily Backup.")
        Me.dtpScanTime.Value = New Date(2010, 3, 22, 12, 0, 0, 0)
        '
        'btnsetDBPath
        '
        Me.btnsetDBPath.AutoSize = True
        Me.btnsetDBPath.BackColor = System.Drawing.Color.White
        Me.btnsetDBPath.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnsetDBPath.Location = New System.Drawing.Point(560, 86)
        Me.btnsetDBPath.Name = "btnsetDBPath"
        Me.btnsetDBPath.Size = New System.Drawing.Size(33, 23)
        Me.btnsetDBPath.TabIndex = 1
        Me.btnsetDBPath.Text = "..."
        Me.ToolTip1.SetToolTip(Me.btnsetDBPath, "Click here to choose your backup Location.")
        Me.btnsetDBPath.UseVisualStyleBackColor = False
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GroupBox2.Controls.Add(Me.cbxUseDefault)
        Me.GroupBox2.Controls.Add(Me.btnBackup)
        Me.GroupBox2.Controls.Add(Me.btnsaveSetting)
        Me.GroupBox2.Controls.Add(Me.btnCancel)
        Me.GroupBox2.Controls.Add(Me.txtMnlIndicator)
        Me.GroupBox2.Controls.Add(Me.cbxEnableScan)
        Me.GroupBox2.Controls.Add(Me.txtDBPath)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.lblScansTime)
        Me.GroupBox2.Controls.Add(Me.dtpScanTime)
        Me.GroupBox2.Controls.Add(Me.btnsetDBPath)
        Me.GroupBox2.Controls.Add(Me.cbxAutoBackup)
        Me.GroupBox2.Controls.Add(Me.PaneCaption1)
        Me.GroupBox2.Controls.Add(Me.PaneCaption2)
        Me.GroupBox2.Location = New System.Drawing.Point(0, 23)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(602, 231)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        '
        'btnsaveSetting
        '
        Me.btnsaveSetting.AutoSize = True
        Me.btnsaveSetting.BackColor = System.Drawing.Color.White
        Me.btnsaveSetting.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnsaveSetting.Location = New System.Drawing.Point(411, 201)
        Me.btnsaveSetting.Name = "btnsaveSetting"
        Me.btnsaveSetting.Size = New System.Drawing.Size(88, 23)
        Me.btnsaveSetting.TabIndex = 8
        Me.btnsaveSetting.Text = "&Save"
        Me.btnsaveSetting.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.AutoSize = True
        Me.btnCancel.BackColor = System.Drawing.Color.White
        Me.btnCancel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(505, 201)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(88, 23)
        Me.btnCancel.TabIndex = 9
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'txtMnlIndicator
        '
        Me.txtMnlIndicator.Location = New System.Drawing.Point(109, 166)
        Me.txtMnlIndicator.Name = "txtMnlIndicator"
        Me.txtMnlIndicator.Size = New System.Drawing.Size(63, 20)
        Me.txtMnlIndicator.TabIndex = 5
        Me.txtMnlIndicator.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(6, 66)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(91, 13)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "Backup Location :"
        '
        'lblScansTime
        '
        Me.lblScansTime.AutoSize = True
        Me.lblScansTime.BackColor = System.Drawing.Color.Transparent
        Me.lblScansTime.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblScansTime.Location = New System.Drawing.Point(6, 143)
        Me.lblScansTime.Name = "lblScansTime"
        Me.lblScansTime.Size = New System.Drawing.Size(283, 13)
        Me.lblScansTime.TabIndex = 7
        Me.lblScansTime.Text = "What time would you like your daily backup to take place?"
        '
        'cbxUseDefault
        '
        Me.cbxUseDefault.AutoSize = True
        Me.cbxUseDefault.BackColor = System.Drawing.Color.Transparent
        Me.cbxUseDefault.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbxUseDefault.Location = New System.Drawing.Point(419, 65)
        Me.cbxUseDefault.Name = "cbxUseDefault"
        Me.cbxUseDefault.Size = New System.Drawing.Size(139, 17)
        Me.cbxUseDefault.TabIndex = 3
        Me.cbxUseDefault.Text = "Use Default Destination"
        Me.cbxUseDefault.UseVisualStyleBackColor = False
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.ToolStripMenuItem1})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.MenuStrip1.Size = New System.Drawing.Size(602, 24)
        Me.MenuStrip1.TabIndex = 4
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BackUpToolStripMenuItem1, Me.RestoreToolStripMenuItem, Me.ToolStripMenuItem2, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(35, 20)
        Me.FileToolStripMenuItem.Text = "&File"
        '
        'BackUpToolStripMenuItem1
        '
        Me.BackUpToolStripMenuItem1.Name = "BackUpToolStripMenuItem1"
        Me.BackUpToolStripMenuItem1.Size = New System.Drawing.Size(127, 22)
        Me.BackUpToolStripMenuItem1.Text = "&BackUp ..."
        '
        'RestoreToolStripMenuItem
        '
        Me.RestoreToolStripMenuItem.Enabled = False
        Me.RestoreToolStripMenuItem.Name = "RestoreToolStripMenuItem"
        Me.RestoreToolStripMenuItem.Size = New System.Drawing.Size(127, 22)
        Me.RestoreToolStripMenuItem.Text = "&Restore ..."
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(124, 6)
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(127, 22)
        Me.ExitToolStripMenuItem.Text = "E&xit"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ShrinkToolStripMenuItem, Me.PerformanceTuningToolStripMenuItem})
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(46, 20)
        Me.ToolStripMenuItem1.Text = "&Tasks"
        '
        'ShrinkToolStripMenuItem
        '
        Me.ShrinkToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DatabaseToolStripMenuItem, Me.FilesToolStripMenuItem})
        Me.ShrinkToolStripMenuItem.Name = "ShrinkToolStripMenuItem"
        Me.ShrinkToolStripMenuItem.Size = New System.Drawing.Size(170, 22)
        Me.ShrinkToolStripMenuItem.Text = "&Shrink"
        '
        'DatabaseToolStripMenuItem
        '
        Me.DatabaseToolStripMenuItem.Name = "DatabaseToolStripMenuItem"
        Me.DatabaseToolStripMenuItem.Size = New System.Drawing.Size(120, 22)
        Me.DatabaseToolStripMenuItem.Text = "Database"
        '
        'FilesToolStripMenuItem
        '
        Me.FilesToolStripMenuItem.Name = "FilesToolStripMenuItem"
        Me.FilesToolStripMenuItem.Size = New System.Drawing.Size(120, 22)
        Me.FilesToolStripMenuItem.Text = "Files"
        '
        'PerformanceTuningToolStripMenuItem
        '
        Me.PerformanceTuningToolStripMenuItem.Name = "PerformanceTuningToolStripMenuItem"
        Me.PerformanceTuningToolStripMenuItem.Size = New System.Drawing.Size(170, 22)
        Me.PerformanceTuningToolStripMenuItem.Text = "Performance Tuning"
        '
        'PaneCaption2
        '
        Me.PaneCaption2.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PaneCaption2.Caption = "Auto/Manual Backup"
        Me.PaneCaption2.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PaneCaption2.Location = New System.Drawing.Point(0, 10)
        Me.PaneCaption2.Name = "PaneCaption2"
        Me.PaneCaption2.Size = New System.Drawing.Size(600, 17)
        Me.PaneCaption2.TabIndex = 26
        '
        'PaneCaption1
        '
        Me.PaneCaption1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PaneCaption1.Caption = "Backup Schedule"
        Me.PaneCaption1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PaneCaption1.Location = New System.Drawing.Point(1, 119)
        Me.PaneCaption1.Name = "PaneCaption1"
        Me.PaneCaption1.Size = New System.Drawing.Size(599, 17)
        Me.PaneCaption1.TabIndex = 27
        '
        'frmDBBackup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(602, 276)
        Me.Controls.Add(Me.sbarBackup)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.Name = "frmDBBackup"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Database Backup"
        Me.sbarBackup.ResumeLayout(False)
        Me.sbarBackup.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents sbarBackup As System.Windows.Forms.StatusStrip
    Friend WithEvents tsCRNumber As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tsUserID As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tsDateTime As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents DBBackuptimer As System.Windows.Forms.Timer
    Friend WithEvents SaveFiledlg As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btnsaveSetting As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents cbxAutoBackup As System.Windows.Forms.CheckBox
    Friend WithEvents txtMnlIndicator As System.Windows.Forms.TextBox
    Friend WithEvents cbxEnableScan As System.Windows.Forms.CheckBox
    Friend WithEvents btnBackup As System.Windows.Forms.Button
    Friend WithEvents txtDBPath As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblScansTime As System.Windows.Forms.Label
    Friend WithEvents dtpScanTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnsetDBPath As System.Windows.Forms.Button
    Friend WithEvents cbxUseDefault As System.Windows.Forms.CheckBox
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShrinkToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DatabaseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FilesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BackUpToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RestoreToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents bkpProgressbar As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents PerformanceTuningToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PaneCaption2 As CLord.Windows.Control.Base.PaneCaption
    Friend WithEvents PaneCaption1 As CLord.Windows.Control.Base.PaneCaption
End Class
