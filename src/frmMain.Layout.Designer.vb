Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.tsmImportMessageExplorer = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmImportMessageDeclaration = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTradEConnect = New System.Windows.Forms.MainMenu(Me.components)
        Me.ToolBarImage = New System.Windows.Forms.ImageList(Me.components)
        Me.PaneCaption1 = New CalnoRix.Windows.Control.Base.PaneCaption
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.PnlMain1 = New TradEConnect.pnlMain
        Me.PnlMessage1 = New TradEConnect.pnlMessage
        Me.PnlHarmoniseSystemCode1 = New TradEConnect.pnlHarmoniseSystemCode
        Me.PnlOldHarmoniseSystemCode1 = New TradEConnect.pnlOldHarmoniseSystemCode
        Me.PnlNewHarmoniseSystemCode1 = New TradEConnect.pnlNewHarmoniseSystemCode
        Me.PnlSingaporePlace1 = New TradEConnect.pnlSingaporePlace
        Me.PnlAccount1 = New TradEConnect.pnlAccount
        Me.PnlOldCurrencyExchangeRate1 = New TradEConnect.pnlOldCurrencyExchangeRate
        Me.PnlCountry1 = New TradEConnect.pnlCountry
        Me.PnlCurrencyExchangeRate1 = New TradEConnect.pnlCurrencyExchangeRate
        Me.PnlProhibitionOrderType1 = New TradEConnect.pnlProhibitionOrderType
        Me.PnlInternationalPort1 = New TradEConnect.pnlInternationalPort
        Me.PnlUnitOfMeasurement1 = New TradEConnect.pnlUnitOfMeasurement
        Me.PnlPartyTrader1 = New TradEConnect.pnlPartyTrader
        Me.PnlTextileCategory1 = New TradEConnect.pnlTextileCategory
        Me.PnlPermitApprovalCode1 = New TradEConnect.pnlPermitApprovalCode
        Me.PnlCASCProduct1 = New TradEConnect.pnlCASCProduct
        Me.PnlUENPartyTrader1 = New TradEConnect.PnlPartyTraderUEN
        Me.pnlCustomsProcedureCode1 = New TradEConnect.pnlCustomsProcedureCode
        Me.pnlDataAdapterExplorer1 = New TradEConnect.pnlDataAdapterExplorer
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer
        Me.PnlTreeView1 = New TradEConnect.pnlTreeView
        Me.toolstripTradEConnect = New System.Windows.Forms.ToolStrip
        Me.tsbCommunication = New System.Windows.Forms.ToolStripSplitButton
        Me.tsmItemChange90DaysPassword = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsbToolsUtilities = New System.Windows.Forms.ToolStripSplitButton
        Me.tsmItemUpdateExchangeRate = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmItemArchiveRestorePermit = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmArchive = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmRestore = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmItemImportExportFunction = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmItemDatabaseBackup = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmItemPermitDeletion = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmItemPrinterSetup = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmPurgeFiles = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmHouseKeepOldExchangeRate = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmPurgeTempFiles = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmPurgeEventLogFiles = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmPurgeAuditTrailLogsFiles = New System.Windows.Forms.ToolStripMenuItem
        Me.tsbUserfulLinks = New System.Windows.Forms.ToolStripSplitButton
        Me.tsmItemSelmeNexITC = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmItemCAProductCountryPortCodeSearch = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmItemSingaporeCustoms = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmItemStrategicGoodsControl = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmItemVesselArrivalDepartureFromSingapore = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmItemFlightsArrivalDeparture = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmItemSearchYourUEN = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmItemTradeExchange = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmItemCertificateofOrigin = New System.Windows.Forms.ToolStripMenuItem
        Me.tsbHelp = New System.Windows.Forms.ToolStripSplitButton
        Me.tsmItemTradeNetLiveUpdate = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmItemEmailUs = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmItemInstantLiveSupport = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmOnlineCodeMaintenanceUpdates = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmItemSingaporeCustomsExchangeRate = New System.Windows.Forms.ToolStripMenuItem
        Me.tsbCodeMaintenance = New System.Windows.Forms.ToolStripSplitButton
        Me.tsmPartyTraderProfile = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmCurrencyExchangeRate = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmCurrencyExchangeRateCurrent = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmCurrencyExchangeRateOld = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmCountryCode = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmPortCode = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmHarmonizeSystemCode = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmSingaporePlaceRelRecVessel = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmTextileCategoryCode = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmUnitofMeasurement = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmPermitConditionCode = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmCASCProductCode = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmUserProfile = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmSystemConfiguration = New System.Windows.Forms.ToolStripMenuItem
        Me.tsbReports = New System.Windows.Forms.ToolStripSplitButton
        Me.tsmItemDeclarationPendingAlertReport = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmItemMessageSent = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmItemMessageReceived = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmItemSubmittedDeclaration = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmItemGSTDutyPayment = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmItemAuditTrail = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmItemUpdate = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmItemUserStatistics = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmItemConditionaNonConditionalPermitMessageReports = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmItemChangeProgramPassword = New System.Windows.Forms.ToolStripMenuItem
        Me.tsTradEConnect = New System.Windows.Forms.ToolStrip
        Me.tsbtnEmail = New System.Windows.Forms.ToolStripButton
        Me.tsbtnSend = New System.Windows.Forms.ToolStripButton
        Me.tsbtnReceive = New System.Windows.Forms.ToolStripButton
        Me.tsbtnHome = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.tsbtnBack = New System.Windows.Forms.ToolStripButton
        Me.tsbtnForward = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.tsbtnOpen = New System.Windows.Forms.ToolStripButton
        Me.tsbtnSave = New System.Windows.Forms.ToolStripButton
        Me.tsbtnFind = New System.Windows.Forms.ToolStripButton
        Me.tsbtnPrint = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.tsbUEN = New System.Windows.Forms.ToolStripButton
        Me.tsbHSCode = New System.Windows.Forms.ToolStripButton
        Me.tsbNTP = New System.Windows.Forms.ToolStripButton
        Me.tsbGSTSearch = New System.Windows.Forms.ToolStripButton
        Me.TradEConnectTimer = New System.Windows.Forms.Timer(Me.components)
        Me.TradEConnectBackupTimer = New System.Windows.Forms.Timer(Me.components)
        Me.TradeConnectPrintDlg = New System.Windows.Forms.PrintDialog
        Me.sbarTradEConnect = New System.Windows.Forms.ToolStrip
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel
        Me.sbarPanCRNumber = New System.Windows.Forms.ToolStripLabel
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.sbarPanUserID = New System.Windows.Forms.ToolStripLabel
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator
        Me.sbarPanMailboxID = New System.Windows.Forms.ToolStripLabel
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator
        Me.sbarPanGSTRate = New System.Windows.Forms.ToolStripLabel
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator
        Me.sbarPanAppType = New System.Windows.Forms.ToolStripLabel
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator
        Me.sbarPanDateFormat = New System.Windows.Forms.ToolStripLabel
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator
        Me.sbarPanAHTN = New System.Windows.Forms.ToolStripLabel
        Me.TradEConnectProgressBar = New System.Windows.Forms.ProgressBar
        Me.TradEConnectToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblRenewalInfo = New System.Windows.Forms.Label
        Me.ttipTradeNetUpdates = New System.Windows.Forms.ToolTip(Me.components)
        Me.tmr_TradEConnectMaintenance = New System.Windows.Forms.Timer(Me.components)
        Me.bwNotiferWorker = New System.ComponentModel.BackgroundWorker()
        Me.GetPermitsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Dim DataIntegrationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.toolstripTradEConnect.SuspendLayout()
        Me.tsTradEConnect.SuspendLayout()
        Me.sbarTradEConnect.SuspendLayout()
        Me.SuspendLayout()
        '
        'DataIntegrationToolStripMenuItem
        '
        DataIntegrationToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GetPermitsToolStripMenuItem, Me.tsmImportMessageExplorer, Me.tsmImportMessageDeclaration})
        DataIntegrationToolStripMenuItem.Name = "tsmDataIntegration"
        DataIntegrationToolStripMenuItem.ShowShortcutKeys = False
        DataIntegrationToolStripMenuItem.Size = New System.Drawing.Size(239, 22)
        DataIntegrationToolStripMenuItem.Text = "Data Integration"
        '
        'tsmImportMessageExplorer
        '
        Me.tsmImportMessageExplorer.Name = "tsmImportMessageExplorer"
        Me.tsmImportMessageExplorer.Size = New System.Drawing.Size(247, 22)
        Me.tsmImportMessageExplorer.Text = "Import &Message Explorer..."
        '
        'tsmImportMessageDeclaration
        '
        Me.tsmImportMessageDeclaration.Name = "tsmImportMessageDeclaration"
        Me.tsmImportMessageDeclaration.Size = New System.Drawing.Size(247, 22)
        Me.tsmImportMessageDeclaration.Text = "Import &Message/Declaration..."
        '
        'ToolBarImage
        '
        Me.ToolBarImage.ImageStream = CType(resources.GetObject("ToolBarImage.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ToolBarImage.TransparentColor = System.Drawing.Color.Transparent
        Me.ToolBarImage.Images.SetKeyName(0, "arrow-back_16.gif")
        Me.ToolBarImage.Images.SetKeyName(1, "arrow-forward_16.gif")
        Me.ToolBarImage.Images.SetKeyName(2, "folder-open_16.gif")
        Me.ToolBarImage.Images.SetKeyName(3, "save_16.gif")
        Me.ToolBarImage.Images.SetKeyName(4, "print_16.gif")
        Me.ToolBarImage.Images.SetKeyName(5, "send_16.bmp")
        Me.ToolBarImage.Images.SetKeyName(6, "recv_16.bmp")
        Me.ToolBarImage.Images.SetKeyName(7, "find_16.bmp")
        Me.ToolBarImage.Images.SetKeyName(8, "mail_16.gif")
        '
        'PaneCaption1
        '
        Me.PaneCaption1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PaneCaption1.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.PaneCaption1.InactiveGradientHighColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PaneCaption1.InactiveGradientLowColor = System.Drawing.Color.FromArgb(CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PaneCaption1.Location = New System.Drawing.Point(0, 0)
        Me.PaneCaption1.Name = "PaneCaption1"
        Me.PaneCaption1.Size = New System.Drawing.Size(762, 441)
        Me.PaneCaption1.TabIndex = 6
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Window
        Me.Panel1.Controls.Add(Me.PnlMain1)
        Me.Panel1.Controls.Add(Me.PnlMessage1)
        Me.Panel1.Controls.Add(Me.PnlHarmoniseSystemCode1)
        Me.Panel1.Controls.Add(Me.PnlOldHarmoniseSystemCode1)
        Me.Panel1.Controls.Add(Me.PnlNewHarmoniseSystemCode1)
        Me.Panel1.Controls.Add(Me.PnlSingaporePlace1)
        Me.Panel1.Controls.Add(Me.PnlAccount1)
        Me.Panel1.Controls.Add(Me.PnlOldCurrencyExchangeRate1)
        Me.Panel1.Controls.Add(Me.PnlCountry1)
        Me.Panel1.Controls.Add(Me.PnlCurrencyExchangeRate1)
        Me.Panel1.Controls.Add(Me.PnlProhibitionOrderType1)
        Me.Panel1.Controls.Add(Me.PnlInternationalPort1)
        Me.Panel1.Controls.Add(Me.PnlUnitOfMeasurement1)
        Me.Panel1.Controls.Add(Me.PnlPartyTrader1)
        Me.Panel1.Controls.Add(Me.PnlTextileCategory1)
        Me.Panel1.Controls.Add(Me.PnlPermitApprovalCode1)
        Me.Panel1.Controls.Add(Me.PnlCASCProduct1)
        Me.Panel1.Controls.Add(Me.PnlUENPartyTrader1)
        Me.Panel1.Controls.Add(Me.pnlCustomsProcedureCode1)
        Me.Panel1.Controls.Add(Me.pnlDataAdapterExplorer1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(540, 385)
        Me.Panel1.TabIndex = 9
        '
        'PnlMain1
        '
        Me.PnlMain1.AutoScroll = True
        Me.PnlMain1.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.PnlMain1.InactiveGradientHighColor = System.Drawing.SystemColors.Window
        Me.PnlMain1.InactiveGradientLowColor = System.Drawing.SystemColors.Window
        Me.PnlMain1.Location = New System.Drawing.Point(250, 136)
        Me.PnlMain1.Name = "PnlMain1"
        Me.PnlMain1.Size = New System.Drawing.Size(49, 120)
        Me.PnlMain1.TabIndex = 14
        Me.PnlMain1.Visible = False
        '
        'PnlMessage1
        '
        Me.PnlMessage1.Location = New System.Drawing.Point(200, 136)
        Me.PnlMessage1.Name = "PnlMessage1"
        Me.PnlMessage1.oDoc = Nothing
        Me.PnlMessage1.Size = New System.Drawing.Size(44, 117)
        Me.PnlMessage1.TabIndex = 13
        Me.PnlMessage1.URL = Nothing
        Me.PnlMessage1.Visible = False
        '
        'PnlHarmoniseSystemCode1
        '
        Me.PnlHarmoniseSystemCode1.BackColor = System.Drawing.SystemColors.Window
        Me.PnlHarmoniseSystemCode1.HarmoniseSystemState = False
        Me.PnlHarmoniseSystemCode1.Location = New System.Drawing.Point(9, 8)
        Me.PnlHarmoniseSystemCode1.Name = "PnlHarmoniseSystemCode1"
        Me.PnlHarmoniseSystemCode1.Padding = New System.Windows.Forms.Padding(1)
        Me.PnlHarmoniseSystemCode1.Size = New System.Drawing.Size(40, 120)
        Me.PnlHarmoniseSystemCode1.TabIndex = 11
        Me.PnlHarmoniseSystemCode1.Visible = False
        '
        'PnlOldHarmoniseSystemCode1
        '
        Me.PnlOldHarmoniseSystemCode1.BackColor = System.Drawing.SystemColors.Window
        Me.PnlOldHarmoniseSystemCode1.HarmoniseSystemState = False
        Me.PnlOldHarmoniseSystemCode1.Location = New System.Drawing.Point(9, 8)
        Me.PnlOldHarmoniseSystemCode1.Name = "PnlOldHarmoniseSystemCode1"
        Me.PnlOldHarmoniseSystemCode1.Padding = New System.Windows.Forms.Padding(1)
        Me.PnlOldHarmoniseSystemCode1.Size = New System.Drawing.Size(40, 120)
        Me.PnlOldHarmoniseSystemCode1.TabIndex = 12
        Me.PnlOldHarmoniseSystemCode1.Visible = False
        '
        'PnlNewHarmoniseSystemCode1
        '
        Me.PnlNewHarmoniseSystemCode1.BackColor = System.Drawing.SystemColors.Window
        Me.PnlNewHarmoniseSystemCode1.HarmoniseSystemState = False
        Me.PnlNewHarmoniseSystemCode1.Location = New System.Drawing.Point(9, 8)
        Me.PnlNewHarmoniseSystemCode1.Name = "PnlNewHarmoniseSystemCode1"
        Me.PnlNewHarmoniseSystemCode1.Padding = New System.Windows.Forms.Padding(1)
        Me.PnlNewHarmoniseSystemCode1.Size = New System.Drawing.Size(40, 120)
        Me.PnlNewHarmoniseSystemCode1.TabIndex = 13
        Me.PnlNewHarmoniseSystemCode1.Visible = False
        '
        'PnlSingaporePlace1
        '
        Me.PnlSingaporePlace1.BackColor = System.Drawing.SystemColors.Window
        Me.PnlSingaporePlace1.Location = New System.Drawing.Point(296, 8)
        Me.PnlSingaporePlace1.Name = "PnlSingaporePlace1"
        Me.PnlSingaporePlace1.Padding = New System.Windows.Forms.Padding(1)
        Me.PnlSingaporePlace1.Size = New System.Drawing.Size(40, 120)
        Me.PnlSingaporePlace1.TabIndex = 10
        Me.PnlSingaporePlace1.Visible = False
        '
        'PnlAccount1
        '
        Me.PnlAccount1.BackColor = System.Drawing.SystemColors.Window
        Me.PnlAccount1.Location = New System.Drawing.Point(152, 136)
        Me.PnlAccount1.Name = "PnlAccount1"
        Me.PnlAccount1.Padding = New System.Windows.Forms.Padding(1)
        Me.PnlAccount1.Size = New System.Drawing.Size(42, 120)
        Me.PnlAccount1.TabIndex = 9
        Me.PnlAccount1.Visible = False
        '
        'PnlOldCurrencyExchangeRate1
        '
        Me.PnlOldCurrencyExchangeRate1.BackColor = System.Drawing.SystemColors.Window
        Me.PnlOldCurrencyExchangeRate1.CurrencyOldExchangeRateState = False
        Me.PnlOldCurrencyExchangeRate1.Location = New System.Drawing.Point(104, 136)
        Me.PnlOldCurrencyExchangeRate1.Name = "PnlOldCurrencyExchangeRate1"
        Me.PnlOldCurrencyExchangeRate1.Padding = New System.Windows.Forms.Padding(1)
        Me.PnlOldCurrencyExchangeRate1.Size = New System.Drawing.Size(40, 120)
        Me.PnlOldCurrencyExchangeRate1.TabIndex = 8
        Me.PnlOldCurrencyExchangeRate1.Visible = False
        '
        'PnlCountry1
        '
        Me.PnlCountry1.BackColor = System.Drawing.SystemColors.Window
        Me.PnlCountry1.CountryState = False
        Me.PnlCountry1.Location = New System.Drawing.Point(56, 136)
        Me.PnlCountry1.Name = "PnlCountry1"
        Me.PnlCountry1.Padding = New System.Windows.Forms.Padding(1)
        Me.PnlCountry1.Size = New System.Drawing.Size(40, 120)
        Me.PnlCountry1.TabIndex = 7
        Me.PnlCountry1.Visible = False
        '
        'PnlCurrencyExchangeRate1
        '
        Me.PnlCurrencyExchangeRate1.BackColor = System.Drawing.SystemColors.Window
        Me.PnlCurrencyExchangeRate1.CurrencyExchangeRateState = False
        Me.PnlCurrencyExchangeRate1.Location = New System.Drawing.Point(8, 136)
        Me.PnlCurrencyExchangeRate1.Name = "PnlCurrencyExchangeRate1"
        Me.PnlCurrencyExchangeRate1.Padding = New System.Windows.Forms.Padding(1)
        Me.PnlCurrencyExchangeRate1.Size = New System.Drawing.Size(40, 120)
        Me.PnlCurrencyExchangeRate1.TabIndex = 6
        Me.PnlCurrencyExchangeRate1.Visible = False
        '
        'PnlProhibitionOrderType1
        '
        Me.PnlProhibitionOrderType1.BackColor = System.Drawing.SystemColors.Window
        Me.PnlProhibitionOrderType1.Location = New System.Drawing.Point(248, 8)
        Me.PnlProhibitionOrderType1.Name = "PnlProhibitionOrderType1"
        Me.PnlProhibitionOrderType1.Padding = New System.Windows.Forms.Padding(1)
        Me.PnlProhibitionOrderType1.Size = New System.Drawing.Size(40, 120)
        Me.PnlProhibitionOrderType1.TabIndex = 5
        Me.PnlProhibitionOrderType1.Visible = False
        '
        'PnlInternationalPort1
        '
        Me.PnlInternationalPort1.BackColor = System.Drawing.SystemColors.Window
        Me.PnlInternationalPort1.InternationalPortState = False
        Me.PnlInternationalPort1.Location = New System.Drawing.Point(200, 8)
        Me.PnlInternationalPort1.Name = "PnlInternationalPort1"
        Me.PnlInternationalPort1.Padding = New System.Windows.Forms.Padding(1)
        Me.PnlInternationalPort1.Size = New System.Drawing.Size(40, 120)
        Me.PnlInternationalPort1.TabIndex = 4
        Me.PnlInternationalPort1.Visible = False
        '
        'PnlUnitOfMeasurement1
        '
        Me.PnlUnitOfMeasurement1.BackColor = System.Drawing.SystemColors.Window
        Me.PnlUnitOfMeasurement1.Location = New System.Drawing.Point(152, 8)
        Me.PnlUnitOfMeasurement1.Name = "PnlUnitOfMeasurement1"
        Me.PnlUnitOfMeasurement1.Padding = New System.Windows.Forms.Padding(1)
        Me.PnlUnitOfMeasurement1.Size = New System.Drawing.Size(40, 120)
        Me.PnlUnitOfMeasurement1.TabIndex = 3
        Me.PnlUnitOfMeasurement1.Visible = False
        '
        'PnlPartyTrader1
        '
        Me.PnlPartyTrader1.BackColor = System.Drawing.SystemColors.Window
        Me.PnlPartyTrader1.Location = New System.Drawing.Point(104, 8)
        Me.PnlPartyTrader1.Name = "PnlPartyTrader1"
        Me.PnlPartyTrader1.Padding = New System.Windows.Forms.Padding(1)
        Me.PnlPartyTrader1.Size = New System.Drawing.Size(40, 120)
        Me.PnlPartyTrader1.TabIndex = 2
        Me.PnlPartyTrader1.Visible = False
        '
        'PnlTextileCategory1
        '
        Me.PnlTextileCategory1.BackColor = System.Drawing.SystemColors.Window
        Me.PnlTextileCategory1.Location = New System.Drawing.Point(56, 8)
        Me.PnlTextileCategory1.Name = "PnlTextileCategory1"
        Me.PnlTextileCategory1.Padding = New System.Windows.Forms.Padding(1)
        Me.PnlTextileCategory1.Size = New System.Drawing.Size(40, 120)
        Me.PnlTextileCategory1.TabIndex = 1
        Me.PnlTextileCategory1.Visible = False
        '
        'PnlPermitApprovalCode1
        '
        Me.PnlPermitApprovalCode1.BackColor = System.Drawing.SystemColors.Window
        Me.PnlPermitApprovalCode1.Location = New System.Drawing.Point(408, 8)
        Me.PnlPermitApprovalCode1.Name = "PnlPermitApprovalCode1"
        Me.PnlPermitApprovalCode1.Padding = New System.Windows.Forms.Padding(1)
        Me.PnlPermitApprovalCode1.Size = New System.Drawing.Size(40, 120)
        Me.PnlPermitApprovalCode1.TabIndex = 16
        Me.PnlPermitApprovalCode1.Visible = False
        '
        'PnlCASCProduct1
        '
        Me.PnlCASCProduct1.BackColor = System.Drawing.SystemColors.Window
        Me.PnlCASCProduct1.CASCProductState = False
        Me.PnlCASCProduct1.Location = New System.Drawing.Point(371, 8)
        Me.PnlCASCProduct1.Name = "PnlCASCProduct1"
        Me.PnlCASCProduct1.Padding = New System.Windows.Forms.Padding(1)
        Me.PnlCASCProduct1.Size = New System.Drawing.Size(41, 120)
        Me.PnlCASCProduct1.TabIndex = 15
        Me.PnlCASCProduct1.Visible = False
        '
        'PnlUENPartyTrader1
        '
        Me.PnlUENPartyTrader1.BackColor = System.Drawing.SystemColors.Window
        Me.PnlUENPartyTrader1.Location = New System.Drawing.Point(342, 8)
        Me.PnlUENPartyTrader1.Name = "PnlUENPartyTrader1"
        Me.PnlUENPartyTrader1.Padding = New System.Windows.Forms.Padding(1)
        Me.PnlUENPartyTrader1.Size = New System.Drawing.Size(41, 120)
        Me.PnlUENPartyTrader1.TabIndex = 15
        Me.PnlUENPartyTrader1.Visible = False
        '
        'pnlCustomsProcedureCode1
        '
        Me.pnlCustomsProcedureCode1.BackColor = System.Drawing.SystemColors.Window
        Me.pnlCustomsProcedureCode1.Location = New System.Drawing.Point(445, 8)
        Me.pnlCustomsProcedureCode1.Name = "pnlCustomsProcedureCode1"
        Me.pnlCustomsProcedureCode1.Padding = New System.Windows.Forms.Padding(1)
        Me.pnlCustomsProcedureCode1.Size = New System.Drawing.Size(41, 120)
        Me.pnlCustomsProcedureCode1.TabIndex = 15
        Me.pnlCustomsProcedureCode1.Visible = False
        '
        'pnlDataAdapterExplorer1
        '
        Me.pnlDataAdapterExplorer1.BackColor = System.Drawing.SystemColors.Window
        Me.pnlDataAdapterExplorer1.Location = New System.Drawing.Point(445, 8)
        Me.pnlDataAdapterExplorer1.Name = "pnlDataAdapterExplorer1"
        Me.pnlDataAdapterExplorer1.Padding = New System.Windows.Forms.Padding(1)
        Me.pnlDataAdapterExplorer1.Size = New System.Drawing.Size(41, 120)
        Me.pnlDataAdapterExplorer1.TabIndex = 15
        Me.pnlDataAdapterExplorer1.Visible = False
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top _
                    Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.Location = New System.Drawing.Point(5, 28)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.SplitContainer2)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel1)
        Me.SplitContainer1.Size = New System.Drawing.Size(752, 385)
        Me.SplitContainer1.SplitterDistance = 208
        Me.SplitContainer1.TabIndex = 10
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.PnlTreeView1)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.toolstripTradEConnect)
        Me.SplitContainer2.Size = New System.Drawing.Size(208, 385)
        Me.SplitContainer2.SplitterDistance = 305
        Me.SplitContainer2.TabIndex = 0
        '
        'PnlTreeView1
        '
        Me.PnlTreeView1.BackColor = System.Drawing.SystemColors.Window
        Me.PnlTreeView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlTreeView1.Location = New System.Drawing.Point(0, 0)
        Me.PnlTreeView1.Name = "PnlTreeView1"
        Me.PnlTreeView1.Padding = New System.Windows.Forms.Padding(1)
        Me.PnlTreeView1.Size = New System.Drawing.Size(208, 305)
        Me.PnlTreeView1.TabIndex = 0
        '
        'toolstripTradEConnect
        '
        Me.toolstripTradEConnect.Dock = System.Windows.Forms.DockStyle.Fill
        Me.toolstripTradEConnect.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbCommunication, Me.tsbCodeMaintenance, Me.tsbReports, Me.tsbToolsUtilities, Me.tsbUserfulLinks, Me.tsbHelp})
        Me.toolstripTradEConnect.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.toolstripTradEConnect.Location = New System.Drawing.Point(0, 0)
        Me.toolstripTradEConnect.Name = "toolstripTradEConnect"
        Me.toolstripTradEConnect.Size = New System.Drawing.Size(208, 76)
        Me.toolstripTradEConnect.TabIndex = 0
        Me.toolstripTradEConnect.Text = EVENTLOGNAME
        '
        'tsbCommunication
        '
        Me.tsbCommunication.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmItemChange90DaysPassword})
        Me.tsbCommunication.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.World)
        Me.tsbCommunication.Image = CType(resources.GetObject("tsbCommunication.Image"), System.Drawing.Image)
        Me.tsbCommunication.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tsbCommunication.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbCommunication.Name = "tsbCommunication"
        Me.tsbCommunication.Size = New System.Drawing.Size(206, 20)
        Me.tsbCommunication.Text = "Online Communication"
        '
        'tsmItemChange90DaysPassword
        '
        Me.tsmItemChange90DaysPassword.Image = My.Resources.Resources.mhub_logo_white
        Me.tsmItemChange90DaysPassword.Name = "tsmItemChange90DaysPassword"
        Me.tsmItemChange90DaysPassword.Size = New System.Drawing.Size(230, 22)
        Me.tsmItemChange90DaysPassword.Text = "Change 90 Days Password..."
        '
        'tsbToolsUtilities
        '
        Me.tsbToolsUtilities.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmItemUpdateExchangeRate, DataIntegrationToolStripMenuItem, Me.tsmItemArchiveRestorePermit, Me.tsmItemImportExportFunction, Me.tsmItemChangeProgramPassword, Me.tsmItemDatabaseBackup, Me.tsmItemPermitDeletion, Me.tsmItemPrinterSetup, Me.tsmPurgeFiles})
        Me.tsbToolsUtilities.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.World)
        Me.tsbToolsUtilities.Image = CType(resources.GetObject("tsbToolsUtilities.Image"), System.Drawing.Image)
        Me.tsbToolsUtilities.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tsbToolsUtilities.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbToolsUtilities.Name = "tsbToolsUtilities"
        Me.tsbToolsUtilities.Size = New System.Drawing.Size(206, 20)
        Me.tsbToolsUtilities.Text = "Tools/Utilities"
        '
        'tsmItemUpdateExchangeRate
        '
        Me.tsmItemUpdateExchangeRate.Name = "tsmItemUpdateExchangeRate"
        Me.tsmItemUpdateExchangeRate.Size = New System.Drawing.Size(239, 22)
        Me.tsmItemUpdateExchangeRate.Text = "Update MAS Exchange Rate..."
        '
        'tsmItemArchiveRestorePermit
        '
        Me.tsmItemArchiveRestorePermit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmArchive, Me.tsmRestore})
        Me.tsmItemArchiveRestorePermit.Name = "tsmItemArchiveRestorePermit"
        Me.tsmItemArchiveRestorePermit.Size = New System.Drawing.Size(239, 22)
        Me.tsmItemArchiveRestorePermit.Text = "Archive Restore Permit"
        '
        'tsmArchive
        '
        Me.tsmArchive.Name = "tsmArchive"
        Me.tsmArchive.Size = New System.Drawing.Size(119, 22)
        Me.tsmArchive.Text = "Archive"
        '
        'tsmRestore
        '
        Me.tsmRestore.Name = "tsmRestore"
        Me.tsmRestore.Size = New System.Drawing.Size(119, 22)
        Me.tsmRestore.Text = "Restore"
        '
        'tsmItemImportExportFunction
        '
        Me.tsmItemImportExportFunction.Name = "tsmItemImportExportFunction"
        Me.tsmItemImportExportFunction.Size = New System.Drawing.Size(239, 22)
        Me.tsmItemImportExportFunction.Text = "Data Import/Export ..."
        '
        'tsmItemDatabaseBackup
        '
        Me.tsmItemDatabaseBackup.Name = "tsmItemDatabaseBackup"
        Me.tsmItemDatabaseBackup.Size = New System.Drawing.Size(239, 22)
        Me.tsmItemDatabaseBackup.Text = "Database Backup/Tuning..."
        '
        'tsmItemPermitDeletion
        '
        Me.tsmItemPermitDeletion.Name = "tsmItemPermitDeletion"
        Me.tsmItemPermitDeletion.Size = New System.Drawing.Size(239, 22)
        Me.tsmItemPermitDeletion.Text = "Deletion by Date..."
        '
        'tsmItemPrinterSetup
        '
        Me.tsmItemPrinterSetup.Name = "tsmItemPrinterSetup"
        Me.tsmItemPrinterSetup.Size = New System.Drawing.Size(239, 22)
        Me.tsmItemPrinterSetup.Text = "Printer Setup..."
        '
        'tsmPurgeFiles
        '
        Me.tsmPurgeFiles.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmHouseKeepOldExchangeRate, Me.tsmPurgeTempFiles, Me.tsmPurgeEventLogFiles, Me.tsmPurgeAuditTrailLogsFiles})
        Me.tsmPurgeFiles.Name = "tsmPurgeFiles"
        Me.tsmPurgeFiles.Size = New System.Drawing.Size(239, 22)
        Me.tsmPurgeFiles.Text = "Purge Files..."
        '
        'tsmHouseKeepOldExchangeRate
        '
        Me.tsmHouseKeepOldExchangeRate.Name = "tsmHouseKeepOldExchangeRate"
        Me.tsmHouseKeepOldExchangeRate.Size = New System.Drawing.Size(222, 22)
        Me.tsmHouseKeepOldExchangeRate.Text = "Delete Old ExchangeRates"
        Me.tsmHouseKeepOldExchangeRate.ToolTipText = "exchange rate that have been in Old list more than 30 days will be deleted."
        '
        'tsmPurgeTempFiles
        '
        Me.tsmPurgeTempFiles.Name = "tsmPurgeTempFiles"
        Me.tsmPurgeTempFiles.Size = New System.Drawing.Size(222, 22)
        Me.tsmPurgeTempFiles.Text = "Temp File"
        '
        'tsmPurgeEventLogFiles
        '
        Me.tsmPurgeEventLogFiles.Name = "tsmPurgeEventLogFiles"
        Me.tsmPurgeEventLogFiles.Size = New System.Drawing.Size(222, 22)
        Me.tsmPurgeEventLogFiles.Text = "EventLog File"
        '
        'tsmPurgeAuditTrailLogsFiles
        '
        Me.tsmPurgeAuditTrailLogsFiles.Name = "tsmPurgeAuditTrailLogsFiles"
        Me.tsmPurgeAuditTrailLogsFiles.Size = New System.Drawing.Size(222, 22)
        Me.tsmPurgeAuditTrailLogsFiles.Text = "AuditTrailLog File"
        '
        'tsbUserfulLinks
        '
        Me.tsbUserfulLinks.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmItemSelmeNexITC, Me.tsmItemCAProductCountryPortCodeSearch, Me.tsmItemSingaporeCustoms, Me.tsmItemStrategicGoodsControl, Me.tsmItemVesselArrivalDepartureFromSingapore, Me.tsmItemFlightsArrivalDeparture, Me.tsmItemSearchYourUEN, Me.tsmItemTradeExchange, Me.tsmItemCertificateofOrigin, Me.tsmItemSingaporeCustomsExchangeRate})
        Me.tsbUserfulLinks.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.World)
        Me.tsbUserfulLinks.Image = CType(resources.GetObject("tsbUserfulLinks.Image"), System.Drawing.Image)
        Me.tsbUserfulLinks.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tsbUserfulLinks.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbUserfulLinks.Name = "tsbUserfulLinks"
        Me.tsbUserfulLinks.Size = New System.Drawing.Size(106, 20)
        Me.tsbUserfulLinks.Text = "Useful Links"
        '
        'tsmItemSelmeNexITC
        '
        Me.tsmItemSelmeNexITC.Name = "tsmItemSelmeNexITC"
        Me.tsmItemSelmeNexITC.Size = New System.Drawing.Size(313, 22)
        Me.tsmItemSelmeNexITC.Text = "SelmeNex ITC..."
        '
        'tsmItemCAProductCountryPortCodeSearch
        '
        Me.tsmItemCAProductCountryPortCodeSearch.Name = "tsmItemCAProductCountryPortCodeSearch"
        Me.tsmItemCAProductCountryPortCodeSearch.Size = New System.Drawing.Size(313, 22)
        Me.tsmItemCAProductCountryPortCodeSearch.Text = "CA Product/Country/Port Code Search"
        '
        'tsmItemSingaporeCustoms
        '
        Me.tsmItemSingaporeCustoms.Name = "tsmItemSingaporeCustoms"
        Me.tsmItemSingaporeCustoms.Size = New System.Drawing.Size(313, 22)
        Me.tsmItemSingaporeCustoms.Text = "Singapore Customs..."
        '
        'tsmItemStrategicGoodsControl
        '
        Me.tsmItemStrategicGoodsControl.Name = "tsmItemStrategicGoodsControl"
        Me.tsmItemStrategicGoodsControl.Size = New System.Drawing.Size(313, 22)
        Me.tsmItemStrategicGoodsControl.Text = "Strategic Goods Control..."
        '
        'tsmItemVesselArrivalDepartureFromSingapore
        '
        Me.tsmItemVesselArrivalDepartureFromSingapore.Name = "tsmItemVesselArrivalDepartureFromSingapore"
        Me.tsmItemVesselArrivalDepartureFromSingapore.Size = New System.Drawing.Size(313, 22)
        Me.tsmItemVesselArrivalDepartureFromSingapore.Text = "Vessel Arrival Departure From Singapore..."
        '
        'tsmItemFlightsArrivalDeparture
        '
        Me.tsmItemFlightsArrivalDeparture.Name = "tsmItemFlightsArrivalDeparture"
        Me.tsmItemFlightsArrivalDeparture.Size = New System.Drawing.Size(313, 22)
        Me.tsmItemFlightsArrivalDeparture.Text = "Flights Arrival/Departure..."
        '
        'tsmItemSearchYourUEN
        '
        Me.tsmItemSearchYourUEN.Name = "tsmItemSearchYourUEN"
        Me.tsmItemSearchYourUEN.Size = New System.Drawing.Size(313, 22)
        Me.tsmItemSearchYourUEN.Text = "Search your UEN..."
        '
        'tsmItemTradeExchange
        '
        Me.tsmItemTradeExchange.Name = "tsmItemTradeExchange"
        Me.tsmItemTradeExchange.Size = New System.Drawing.Size(313, 22)
        Me.tsmItemTradeExchange.Text = "National Trade Platform (NTP)..."
        '
        'tsmItemCertificateofOrigin
        '
        Me.tsmItemCertificateofOrigin.Name = "tsmItemCertificateofOrigin"
        Me.tsmItemCertificateofOrigin.Size = New System.Drawing.Size(313, 22)
        Me.tsmItemCertificateofOrigin.Text = "Certificate of Origin..."
        '
        'tsbHelp
        '
        Me.tsbHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmItemTradeNetLiveUpdate, Me.tsmItemEmailUs, Me.tsmItemInstantLiveSupport, Me.tsmOnlineCodeMaintenanceUpdates})
        Me.tsbHelp.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.World)
        Me.tsbHelp.Image = CType(resources.GetObject("tsbHelp.Image"), System.Drawing.Image)
        Me.tsbHelp.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tsbHelp.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbHelp.Name = "tsbHelp"
        Me.tsbHelp.Size = New System.Drawing.Size(102, 20)
        Me.tsbHelp.Text = "Online Help"
        '
        'tsmItemTradeNetLiveUpdate
        '
        Me.tsmItemTradeNetLiveUpdate.Name = "tsmItemTradeNetLiveUpdate"
        Me.tsmItemTradeNetLiveUpdate.Size = New System.Drawing.Size(275, 22)
        Me.tsmItemTradeNetLiveUpdate.Text = "TradeNet Live Update..."
        '
        'tsmItemEmailUs
        '
        Me.tsmItemEmailUs.Name = "tsmItemEmailUs"
        Me.tsmItemEmailUs.Size = New System.Drawing.Size(275, 22)
        Me.tsmItemEmailUs.Text = "Email Us..."
        '
        'tsmItemInstantLiveSupport
        '
        Me.tsmItemInstantLiveSupport.Name = "tsmItemInstantLiveSupport"
        Me.tsmItemInstantLiveSupport.Size = New System.Drawing.Size(275, 22)
        Me.tsmItemInstantLiveSupport.Text = "Instant Live Support..."
        '
        'tsmOnlineCodeMaintenanceUpdates
        '
        Me.tsmOnlineCodeMaintenanceUpdates.Name = "tsmOnlineCodeMaintenanceUpdates"
        Me.tsmOnlineCodeMaintenanceUpdates.Size = New System.Drawing.Size(275, 22)
        Me.tsmOnlineCodeMaintenanceUpdates.Text = "Online Code Maintenance Updates..."
        '
        'tsmItemSingaporeCustomsExchangeRate
        '
        Me.tsmItemSingaporeCustomsExchangeRate.Name = "tsmItemSingaporeCustomsExchangeRate"
        Me.tsmItemSingaporeCustomsExchangeRate.Size = New System.Drawing.Size(313, 22)
        Me.tsmItemSingaporeCustomsExchangeRate.Text = "Singapore Customs Exchange Rate..."
        Dim POTypeToolStripMenuItem As New System.Windows.Forms.ToolStripMenuItem("PO Type Code", Nothing, AddressOf POCountry_Click)
        '
        'tsbCodeMaintenance
        '
        Me.tsbCodeMaintenance.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmPartyTraderProfile, Me.tsmCurrencyExchangeRate, Me.tsmCountryCode, Me.tsmPortCode, Me.tsmHarmonizeSystemCode, Me.tsmSingaporePlaceRelRecVessel, Me.tsmTextileCategoryCode, Me.tsmUnitofMeasurement, Me.tsmPermitConditionCode, POTypeToolStripMenuItem, Me.tsmCASCProductCode, Me.tsmUserProfile, Me.tsmSystemConfiguration})
        Me.tsbCodeMaintenance.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.World)
        Me.tsbCodeMaintenance.Image = CType(resources.GetObject("tsbToolsUtilities.Image"), System.Drawing.Image)
        Me.tsbCodeMaintenance.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tsbCodeMaintenance.Name = "tsbCodeMaintenance"
        Me.tsbCodeMaintenance.Text = "Code Maintenance"
        Me.tsmCurrencyExchangeRate.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmCurrencyExchangeRateCurrent, Me.tsmCurrencyExchangeRateOld})
        '
        'tsbReports
        '
        Me.tsbReports.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmItemDeclarationPendingAlertReport, Me.tsmItemMessageSent, Me.tsmItemMessageReceived, Me.tsmItemSubmittedDeclaration, Me.tsmItemGSTDutyPayment, Me.tsmItemAuditTrail, Me.tsmItemUpdate, Me.tsmItemUserStatistics, Me.tsmItemConditionaNonConditionalPermitMessageReports})
        Me.tsbReports.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.World)
        Me.tsbReports.Image = CType(resources.GetObject("tsbToolsUtilities.Image"), System.Drawing.Image)
        Me.tsbReports.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tsbReports.Name = "tsbReports"
        Me.tsbReports.Text = "Reports"
        '
        'Code Maintenance, Reports and Change Program Password items
        '
        Me.tsmPartyTraderProfile.Name = "tsmPartyTraderProfile"
        Me.tsmPartyTraderProfile.Text = "Party/Trader Profile"
        Me.tsmCurrencyExchangeRate.Name = "tsmCurrencyExchangeRate"
        Me.tsmCurrencyExchangeRate.Text = "Currency Exchange Rate"
        Me.tsmCurrencyExchangeRateCurrent.Name = "tsmCurrencyExchangeRateCurrent"
        Me.tsmCurrencyExchangeRateCurrent.Text = "Current"
        Me.tsmCurrencyExchangeRateOld.Name = "tsmCurrencyExchangeRateOld"
        Me.tsmCurrencyExchangeRateOld.Text = "Old"
        Me.tsmCountryCode.Name = "tsmCountryCode"
        Me.tsmCountryCode.Text = "Country Code"
        Me.tsmPortCode.Name = "tsmPortCode"
        Me.tsmPortCode.Text = "Port Code"
        Me.tsmHarmonizeSystemCode.Name = "tsmHarmonizeSystemCode"
        Me.tsmHarmonizeSystemCode.Text = "Harmonise System Code"
        Me.tsmSingaporePlaceRelRecVessel.Name = "tsmSingaporePlaceRelRecVessel"
        Me.tsmSingaporePlaceRelRecVessel.Text = "Singapore Place Code (Release/Receipt/Vessel)"
        Me.tsmTextileCategoryCode.Name = "tsmTextileCategoryCode"
        Me.tsmTextileCategoryCode.Text = "Textile Category Code"
        Me.tsmUnitofMeasurement.Name = "tsmUnitofMeasurement"
        Me.tsmUnitofMeasurement.Text = "Unit of Measurement"
        Me.tsmPermitConditionCode.Name = "tsmPermitConditionCode"
        Me.tsmPermitConditionCode.Text = "Permit Condition Code"
        Me.tsmCASCProductCode.Name = "tsmCASCProductCode"
        Me.tsmCASCProductCode.Text = "CASC Product Code"
        Me.tsmUserProfile.Name = "tsmUserProfile"
        Me.tsmUserProfile.Text = "User Profile"
        Me.tsmSystemConfiguration.Name = "tsmSystemConfiguration"
        Me.tsmSystemConfiguration.Text = "System Configuration..."
        Me.tsmItemDeclarationPendingAlertReport.Name = "tsmItemDeclarationPendingAlertReport"
        Me.tsmItemDeclarationPendingAlertReport.Text = "Declaration Pending Alert Report..."
        Me.tsmItemMessageSent.Name = "tsmItemMessageSent"
        Me.tsmItemMessageSent.Text = "Message Sent Report..."
        Me.tsmItemMessageReceived.Name = "tsmItemMessageReceived"
        Me.tsmItemMessageReceived.Text = "Message Received Report..."
        Me.tsmItemSubmittedDeclaration.Name = "tsmItemSubmittedDeclaration"
        Me.tsmItemSubmittedDeclaration.Text = "Submitted Declaration Report..."
        Me.tsmItemGSTDutyPayment.Name = "tsmItemGSTDutyPayment"
        Me.tsmItemGSTDutyPayment.Text = "GST/Duty Payment Report..."
        Me.tsmItemAuditTrail.Name = "tsmItemAuditTrail"
        Me.tsmItemAuditTrail.Text = "Audit Trail Report..."
        Me.tsmItemUpdate.Name = "tsmItemUpdate"
        Me.tsmItemUpdate.Text = "Update Report..."
        Me.tsmItemUserStatistics.Name = "tsmItemUserStatistics"
        Me.tsmItemUserStatistics.Text = "User Statistics Report..."
        Me.tsmItemConditionaNonConditionalPermitMessageReports.Name = "tsmItemConditionaNonConditionalPermitMessageReports"
        Me.tsmItemConditionaNonConditionalPermitMessageReports.Text = "Conditional/Non-Conditional Permit Message Report..."
        Me.tsmItemChangeProgramPassword.Name = "tsmItemChangeProgramPassword"
        Me.tsmItemChangeProgramPassword.Text = "Change Program Password..."
        '
        'tsTradEConnect
        '
        Me.tsTradEConnect.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbtnEmail, Me.tsbtnSend, Me.tsbtnReceive, Me.tsbtnHome, Me.ToolStripSeparator1, Me.ToolStripSeparator5, Me.tsbtnBack, Me.tsbtnForward, Me.ToolStripSeparator4, Me.tsbtnOpen, Me.tsbtnSave, Me.tsbtnFind, Me.tsbtnPrint, Me.ToolStripSeparator3, Me.tsbUEN, Me.tsbHSCode, Me.tsbNTP, Me.tsbGSTSearch})
        Me.tsTradEConnect.Location = New System.Drawing.Point(0, 0)
        Me.tsTradEConnect.Name = "tsTradEConnect"
        Me.tsTradEConnect.Size = New System.Drawing.Size(762, 25)
        Me.tsTradEConnect.TabIndex = 11
        Me.tsTradEConnect.Text = "ToolStrip1"
        '
        'tsbtnEmail
        '
        Me.tsbtnEmail.Image = CType(resources.GetObject("tsbtnEmail.Image"), System.Drawing.Image)
        Me.tsbtnEmail.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnEmail.Name = "tsbtnEmail"
        Me.tsbtnEmail.Size = New System.Drawing.Size(56, 22)
        Me.tsbtnEmail.Text = "Email"
        '
        'tsbtnSend
        '
        Me.tsbtnSend.Image = CType(resources.GetObject("tsbtnSend.Image"), System.Drawing.Image)
        Me.tsbtnSend.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnSend.Name = "tsbtnSend"
        Me.tsbtnSend.Size = New System.Drawing.Size(53, 22)
        Me.tsbtnSend.Text = "Send"
        '
        'tsbtnReceive
        '
        Me.tsbtnReceive.Image = CType(resources.GetObject("tsbtnReceive.Image"), System.Drawing.Image)
        Me.tsbtnReceive.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnReceive.Name = "tsbtnReceive"
        Me.tsbtnReceive.Size = New System.Drawing.Size(67, 22)
        Me.tsbtnReceive.Text = "Receive"
        '
        'tsbtnHome
        '
        Me.tsbtnHome.Image = My.Resources.Resources.home
        Me.tsbtnHome.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnHome.Name = "tsbtnHome"
        Me.tsbtnHome.Size = New System.Drawing.Size(106, 22)
        Me.tsbtnHome.Text = "Shortcut Menu"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.AutoSize = False
        Me.ToolStripSeparator5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'tsbtnBack
        '
        Me.tsbtnBack.Image = CType(resources.GetObject("tsbtnBack.Image"), System.Drawing.Image)
        Me.tsbtnBack.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnBack.Margin = New System.Windows.Forms.Padding(5, 1, 0, 2)
        Me.tsbtnBack.Name = "tsbtnBack"
        Me.tsbtnBack.Size = New System.Drawing.Size(52, 22)
        Me.tsbtnBack.Text = "Back"
        '
        'tsbtnForward
        '
        Me.tsbtnForward.Image = CType(resources.GetObject("tsbtnForward.Image"), System.Drawing.Image)
        Me.tsbtnForward.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnForward.Name = "tsbtnForward"
        Me.tsbtnForward.Size = New System.Drawing.Size(70, 22)
        Me.tsbtnForward.Text = "Forward"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.AutoSize = False
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(10, 25)
        '
        'tsbtnOpen
        '
        Me.tsbtnOpen.Image = CType(resources.GetObject("tsbtnOpen.Image"), System.Drawing.Image)
        Me.tsbtnOpen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnOpen.Name = "tsbtnOpen"
        Me.tsbtnOpen.Size = New System.Drawing.Size(56, 22)
        Me.tsbtnOpen.Text = "Open"
        '
        'tsbtnSave
        '
        Me.tsbtnSave.Image = CType(resources.GetObject("tsbtnSave.Image"), System.Drawing.Image)
        Me.tsbtnSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnSave.Name = "tsbtnSave"
        Me.tsbtnSave.Size = New System.Drawing.Size(51, 22)
        Me.tsbtnSave.Text = "Save"
        '
        'tsbtnFind
        '
        Me.tsbtnFind.Image = CType(resources.GetObject("tsbtnFind.Image"), System.Drawing.Image)
        Me.tsbtnFind.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnFind.Name = "tsbtnFind"
        Me.tsbtnFind.Size = New System.Drawing.Size(50, 22)
        Me.tsbtnFind.Text = "Find"
        '
        'tsbtnPrint
        '
        Me.tsbtnPrint.Image = CType(resources.GetObject("tsbtnPrint.Image"), System.Drawing.Image)
        Me.tsbtnPrint.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnPrint.Name = "tsbtnPrint"
        Me.tsbtnPrint.Size = New System.Drawing.Size(52, 22)
        Me.tsbtnPrint.Text = "Print"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.AutoSize = False
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(10, 25)
        '
        'tsbUEN
        '
        Me.tsbUEN.Image = My.Resources.Resources.find_16
        Me.tsbUEN.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbUEN.Name = "tsbUEN"
        Me.tsbUEN.Size = New System.Drawing.Size(50, 22)
        Me.tsbUEN.Text = "UEN"
        Me.tsbUEN.ToolTipText = "Search UEN"
        '
        'tsbHSCode
        '
        Me.tsbHSCode.Image = My.Resources.Resources.find_16
        Me.tsbHSCode.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbHSCode.Name = "tsbHSCode"
        Me.tsbHSCode.Size = New System.Drawing.Size(73, 20)
        Me.tsbHSCode.Text = "HS Code"
        Me.tsbHSCode.ToolTipText = "Search HS Code"
        '
        'tsbNTP
        '
        Me.tsbNTP.Image = My.Resources.Resources.find_16
        Me.tsbNTP.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbNTP.Name = "tsbNTP"
        Me.tsbNTP.Size = New System.Drawing.Size(49, 20)
        Me.tsbNTP.Text = "NTP"
        Me.tsbNTP.ToolTipText = "Search NTP"
        '
        'tsbGSTSearch
        '
        Me.tsbGSTSearch.Image = My.Resources.Resources.find_16
        Me.tsbGSTSearch.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbGSTSearch.Name = "tsbGSTSearch"
        Me.tsbGSTSearch.Size = New System.Drawing.Size(85, 20)
        Me.tsbGSTSearch.Text = "Search GST"
        Me.tsbGSTSearch.ToolTipText = "GST Search"
        '
        'TradEConnectTimer
        '
        Me.TradEConnectTimer.Interval = 1000
        '
        'TradEConnectBackupTimer
        '
        Me.TradEConnectBackupTimer.Interval = 10000
        '
        'TradeConnectPrintDlg
        '
        Me.TradeConnectPrintDlg.UseEXDialog = True
        '
        'sbarTradEConnect
        '
        Me.sbarTradEConnect.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.sbarTradEConnect.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.sbarTradEConnect.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.sbarPanCRNumber, Me.ToolStripSeparator2, Me.sbarPanUserID, Me.ToolStripSeparator7, Me.sbarPanMailboxID, Me.ToolStripSeparator8, Me.sbarPanGSTRate, Me.ToolStripSeparator11, Me.sbarPanAppType, Me.ToolStripSeparator9, Me.sbarPanDateFormat, Me.ToolStripSeparator10, Me.sbarPanAHTN})
        Me.sbarTradEConnect.Location = New System.Drawing.Point(0, 416)
        Me.sbarTradEConnect.Name = "sbarTradEConnect"
        Me.sbarTradEConnect.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.sbarTradEConnect.Size = New System.Drawing.Size(762, 25)
        Me.sbarTradEConnect.TabIndex = 18
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(0, 22)
        '
        'sbarPanCRNumber
        '
        Me.sbarPanCRNumber.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.sbarPanCRNumber.Margin = New System.Windows.Forms.Padding(0, 0, 30, 0)
        Me.sbarPanCRNumber.Name = "sbarPanCRNumber"
        Me.sbarPanCRNumber.Size = New System.Drawing.Size(69, 25)
        Me.sbarPanCRNumber.Text = "CR Number"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'sbarPanUserID
        '
        Me.sbarPanUserID.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.sbarPanUserID.Margin = New System.Windows.Forms.Padding(0, 0, 30, 0)
        Me.sbarPanUserID.Name = "sbarPanUserID"
        Me.sbarPanUserID.Size = New System.Drawing.Size(44, 25)
        Me.sbarPanUserID.Text = "User ID"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(6, 25)
        '
        'sbarPanMailboxID
        '
        Me.sbarPanMailboxID.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.sbarPanMailboxID.Margin = New System.Windows.Forms.Padding(0, 0, 30, 0)
        Me.sbarPanMailboxID.Name = "sbarPanMailboxID"
        Me.sbarPanMailboxID.Size = New System.Drawing.Size(50, 25)
        Me.sbarPanMailboxID.Text = "MailBox"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(6, 25)
        '
        'sbarPanGSTRate
        '
        Me.sbarPanGSTRate.Name = "sbarPanGSTRate"
        Me.sbarPanGSTRate.Size = New System.Drawing.Size(56, 22)
        Me.sbarPanGSTRate.Text = "GST Rate:"
        Me.sbarPanGSTRate.ToolTipText = "The new GST rate of 8% will take effect on 1 Jan 2023, while the 9% GST rate will" &
    " be effective 1 Jan 2024."
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(6, 25)
        '
        'sbarPanAppType
        '
        Me.sbarPanAppType.ForeColor = System.Drawing.Color.Sienna
        Me.sbarPanAppType.Name = "sbarPanAppType"
        Me.sbarPanAppType.Size = New System.Drawing.Size(73, 22)
        Me.sbarPanAppType.Text = "Stand-Alone"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(6, 25)
        '
        'sbarPanDateFormat
        '
        Me.sbarPanDateFormat.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.sbarPanDateFormat.Margin = New System.Windows.Forms.Padding(0, 0, 50, 0)
        Me.sbarPanDateFormat.Name = "sbarPanDateFormat"
        Me.sbarPanDateFormat.Size = New System.Drawing.Size(57, 25)
        Me.sbarPanDateFormat.Text = "DateTime"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Margin = New System.Windows.Forms.Padding(0, 0, 5, 0)
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(6, 25)
        '
        'sbarPanAHTN
        '
        Me.sbarPanAHTN.Name = "sbarPanAHTN"
        Me.sbarPanAHTN.Size = New System.Drawing.Size(63, 22)
        Me.sbarPanAHTN.Text = "AHTN2017"
        '
        'TradEConnectProgressBar
        '
        Me.TradEConnectProgressBar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TradEConnectProgressBar.Location = New System.Drawing.Point(590, 418)
        Me.TradEConnectProgressBar.Name = "TradEConnectProgressBar"
        Me.TradEConnectProgressBar.Size = New System.Drawing.Size(160, 20)
        Me.TradEConnectProgressBar.TabIndex = 19
        Me.TradEConnectProgressBar.Visible = False
        '
        'TradEConnectToolTip
        '
        Me.TradEConnectToolTip.AutomaticDelay = 0
        Me.TradEConnectToolTip.AutoPopDelay = 0
        Me.TradEConnectToolTip.ForeColor = System.Drawing.Color.Sienna
        Me.TradEConnectToolTip.InitialDelay = 0
        Me.TradEConnectToolTip.IsBalloon = True
        Me.TradEConnectToolTip.ReshowDelay = 0
        Me.TradEConnectToolTip.ShowAlways = True
        Me.TradEConnectToolTip.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.TradEConnectToolTip.ToolTipTitle = "Maintenance Renewal :"
        '
        'lblRenewalInfo
        '
        Me.lblRenewalInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblRenewalInfo.BackColor = System.Drawing.SystemColors.MenuBar
        Me.lblRenewalInfo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblRenewalInfo.Cursor = System.Windows.Forms.Cursors.Help
        Me.lblRenewalInfo.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRenewalInfo.ForeColor = System.Drawing.Color.Red
        Me.lblRenewalInfo.Location = New System.Drawing.Point(590, 418)
        Me.lblRenewalInfo.Name = "lblRenewalInfo"
        Me.lblRenewalInfo.Size = New System.Drawing.Size(160, 20)
        Me.lblRenewalInfo.TabIndex = 20
        Me.lblRenewalInfo.Text = "Maintenance Renewal ?"
        Me.lblRenewalInfo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblRenewalInfo.Visible = False
        '
        'ttipTradeNetUpdates
        '
        Me.ttipTradeNetUpdates.AutomaticDelay = 0
        Me.ttipTradeNetUpdates.IsBalloon = True
        Me.ttipTradeNetUpdates.ShowAlways = True
        Me.ttipTradeNetUpdates.Tag = ""
        Me.ttipTradeNetUpdates.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ttipTradeNetUpdates.ToolTipTitle = "iTradeConnect Update:"
        '
        'tmr_TradEConnectMaintenance
        '
        Me.tmr_TradEConnectMaintenance.Interval = 1000
        '
        'bwNotiferWorker
        '
        Me.bwNotiferWorker.WorkerReportsProgress = True
        Me.bwNotiferWorker.WorkerSupportsCancellation = True
        '
        'GetPermitsToolStripMenuItem
        '
        Me.GetPermitsToolStripMenuItem.Name = "GetPermitsToolStripMenuItem"
        Me.GetPermitsToolStripMenuItem.Size = New System.Drawing.Size(247, 22)
        Me.GetPermitsToolStripMenuItem.Text = "Get &Permits"
        '
        'frmMain
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        Me.ClientSize = New System.Drawing.Size(762, 441)
        Me.Controls.Add(Me.lblRenewalInfo)
        Me.Controls.Add(Me.TradEConnectProgressBar)
        Me.Controls.Add(Me.sbarTradEConnect)
        Me.Controls.Add(Me.tsTradEConnect)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.PaneCaption1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.mnuTradEConnect
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "iTradeConnect"
        Me.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.Panel2.PerformLayout()
        Me.SplitContainer2.ResumeLayout(False)
        Me.toolstripTradEConnect.ResumeLayout(False)
        Me.toolstripTradEConnect.PerformLayout()
        Me.tsTradEConnect.ResumeLayout(False)
        Me.tsTradEConnect.PerformLayout()
        Me.sbarTradEConnect.ResumeLayout(False)
        Me.sbarTradEConnect.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
