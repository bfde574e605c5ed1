Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents tsmItemSingaporeCustomsExchangeRate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmItemCAProductCountryPortCodeSearch As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmItemSingaporeCustoms As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmItemStrategicGoodsControl As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmItemVesselArrivalDepartureFromSingapore As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmItemFlightsArrivalDeparture As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmItemCertificateofOrigin As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmItemTradeNetLiveUpdate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmItemEmailUs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmItemInstantLiveSupport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmOnlineCodeMaintenanceUpdates As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PnlMessage1 As TradEConnect.pnlMessage
    Friend WithEvents tsmItemSearchYourUEN As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmItemTradeExchange As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PnlMain1 As TradEConnect.pnlMain
    Friend WithEvents tsmPartyTraderProfile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmCurrencyExchangeRate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmCurrencyExchangeRateCurrent As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmHouseKeepOldExchangeRate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmCurrencyExchangeRateOld As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmArchive As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmRestore As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmPurgeTempFiles As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmPurgeEventLogFiles As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmPurgeAuditTrailLogsFiles As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmCountryCode As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmPortCode As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmHarmonizeSystemCode As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmSingaporePlaceRelRecVessel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmTextileCategoryCode As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmUnitofMeasurement As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmPermitConditionCode As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmSystemConfiguration As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmUserProfile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmCASCProductCode As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TradEConnectTimer As System.Windows.Forms.Timer
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TradEConnectBackupTimer As System.Windows.Forms.Timer
    Friend WithEvents tsbtnHome As System.Windows.Forms.ToolStripButton
    Friend WithEvents TradeConnectPrintDlg As System.Windows.Forms.PrintDialog
    Friend WithEvents tsbUEN As System.Windows.Forms.ToolStripButton

End Class
