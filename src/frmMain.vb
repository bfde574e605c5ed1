' Declares the main window's state. This includes constants for error logging, an event for log
' clearing, the WithEvents controls, panels and pop-up notifiers, and fields for paths,
' announcements and a maintenance schedule. There are also native Windows API imports and a shared
' flag tied to the session-ending message. Every field declared WithEvents can have its events
' handled by any method of the class through a Handles clause. Controls are Friend, so code in the
' same assembly can reach them, while working state is Private.
Imports CalnoRix.Windows.Control.Base
Imports CalnoRix.Windows.Control.Base.Others
Imports CalnoRix.Utilities
Imports CalnoRix.Reports
Imports TradEConnectDC

Imports CCN

Imports TradEConnectShared
Imports TradEPermit.CertificateOfOrigin
Imports System.ComponentModel
Imports TradEConnectUC

Imports System.Management
Imports System.Xml
Imports System.IO
Imports System.Data.SqlClient

Imports Microsoft.VisualBasic.FileIO
Imports TradEPermit.InPayment
Imports TradEPermit.InNonPayment
Imports TradEPermit.Outward
Imports TradEPermit.TranshipmentMovement
Imports TradEPermit.InPaymentUpdate
Imports TradEPermit.InNonPaymentUpdate
Imports TradEPermit.TranshipmentMovementUpdate
Imports TradEPermit.OutwardUpdate
Imports TradEPermit.Cancel
Imports TradEPermit.Refund
Imports TradEPermit.CCP
Imports TradEPermit.Shortcut
Imports System.Security.Cryptography
Imports System.Threading
Imports System.ComponentModel.BackgroundWorker
Imports MySql.Data.MySqlClient
Imports Microsoft.SqlServer.Management.Smo
Imports CalnoRixCommunication
Imports Microsoft.VisualBasic
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports System.Threading.Thread

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Define Log"

    ''' <summary>
    ''' Name used for the event log. As a Const it is fixed at compile time and is the same for
    ''' every instance of the form.
    ''' </summary>
    Private Const EVENTLOGNAME As String = "TradEConnect"
    ''' <summary>
    ''' Holds only a file name with no folder part, so any code that opens it has to combine it with
    ''' a directory first.
    ''' </summary>
    Private Const ERRORFILENAME As String = "TradEConnectErrors.xml"
    ''' <summary>
    ''' Raised with RaiseEvent. If nothing has subscribed through AddHandler or Handles, raising it
    ''' does nothing and throws no error.
    ''' </summary>
    Public Event EventLogCleared As EventLogClearedEventHandler

#End Region
#Region "Misc Declare"

#End Region
#Region "Form Declare"
    ''' <summary>
    ''' The toolbar controls below are declared WithEvents so their Click and similar events can be
    ''' bound with Handles clauses instead of AddHandler.
    ''' </summary>
    Friend WithEvents ToolBarImage As System.Windows.Forms.ImageList
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents PnlTreeView1 As pnlTreeView
    Friend WithEvents tsTradEConnect As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbtnBack As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbtnForward As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbtnOpen As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbtnSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbtnPrint As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbtnSend As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbtnReceive As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbtnFind As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbtnEmail As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' A second ToolStrip whose split buttons each open a drop-down of the menu items declared
    ''' after them.
    ''' </summary>
    Friend WithEvents toolstripTradEConnect As ToolStrip
    Friend WithEvents tsbCommunication As ToolStripSplitButton
    Friend WithEvents tsbToolsUtilities As ToolStripSplitButton
    Friend WithEvents tsbCodeMaintenance As ToolStripSplitButton
    Friend WithEvents tsbReports As ToolStripSplitButton
    Friend WithEvents tsbUserfulLinks As ToolStripSplitButton
    Friend WithEvents tsmItemChange90DaysPassword As ToolStripMenuItem
    Friend WithEvents tsbHelp As ToolStripSplitButton
    Friend WithEvents tsmItemUpdateExchangeRate As ToolStripMenuItem
    Friend WithEvents tsmItemArchiveRestorePermit As ToolStripMenuItem
    Friend WithEvents tsmItemDatabaseBackup As ToolStripMenuItem
    Friend WithEvents tsmItemPermitDeletion As ToolStripMenuItem
    Friend WithEvents tsmPurgeFiles As ToolStripMenuItem
    Friend WithEvents tsmItemImportExportFunction As ToolStripMenuItem
    Friend WithEvents tsmItemChangeProgramPassword As ToolStripMenuItem
    Friend WithEvents tsmItemPrinterSetup As ToolStripMenuItem
    Friend WithEvents tsmItemDeclarationPendingAlertReport As ToolStripMenuItem
    Friend WithEvents tsmItemMessageSent As ToolStripMenuItem
    Friend WithEvents tsmItemMessageReceived As ToolStripMenuItem
    Friend WithEvents tsmItemSubmittedDeclaration As ToolStripMenuItem
    Friend WithEvents tsmItemGSTDutyPayment As ToolStripMenuItem
    Friend WithEvents tsmItemAuditTrail As ToolStripMenuItem
    Friend WithEvents tsmItemUpdate As ToolStripMenuItem
    Friend WithEvents tsmItemUserStatistics As ToolStripMenuItem
    Friend WithEvents tsmItemConditionaNonConditionalPermitMessageReports As ToolStripMenuItem
    Friend WithEvents tsmItemSelmeNexITC As ToolStripMenuItem
    Friend WithEvents tsbHSCode As ToolStripButton
    Friend WithEvents tsbNTP As ToolStripButton
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents sbarTradEConnect As ToolStrip
    Friend WithEvents ToolStripLabel1 As ToolStripLabel
    Friend WithEvents sbarPanCRNumber As ToolStripLabel
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents sbarPanUserID As ToolStripLabel
    Friend WithEvents ToolStripSeparator7 As ToolStripSeparator
    Friend WithEvents sbarPanMailboxID As ToolStripLabel
    Friend WithEvents ToolStripSeparator8 As ToolStripSeparator
    Friend WithEvents sbarPanDateFormat As ToolStripLabel
    Friend WithEvents ToolStripSeparator9 As ToolStripSeparator
    Friend WithEvents TradEConnectProgressBar As ProgressBar
    Friend WithEvents TradEConnectToolTip As ToolTip
    Friend WithEvents lblRenewalInfo As Label
    Friend WithEvents sbarPanAppType As ToolStripLabel
    Friend WithEvents ToolStripSeparator10 As ToolStripSeparator
    ''' <summary>
    ''' DoWork on a BackgroundWorker runs on a thread-pool thread, so it must not touch controls
    ''' directly. When the worker is started from the UI thread, ProgressChanged and
    ''' RunWorkerCompleted are raised back on that thread.
    ''' </summary>
    Friend WithEvents bwNotiferWorker As System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' A Windows Forms Timer raises Tick on the UI thread. Its handler never overlaps other UI
    ''' work, but a slow handler freezes the window.
    ''' </summary>
    Friend WithEvents tmr_TradEConnectMaintenance As System.Windows.Forms.Timer
    Friend WithEvents tsmImportMessageExplorer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmImportMessageDeclaration As System.Windows.Forms.ToolStripMenuItem

#End Region
#Region "Local Attributes"
    ''' <summary>
    ''' These path strings start as Nothing until assigned, so any code that reads them before then
    ''' must allow for that.
    ''' </summary>
    Private mstrXMLPath As String
    Private mstrHTMLPath As String
    Private mstrDatabasePath As String
    Private mfrmMe As CalnoRixForm
    Private mobjDc As MenuDC
    Private mobjAccount As TradEConnectUC.Account
    Private mobjRecipientMailbox As RecipientMailbox
    Private mobjPartyTraderMgr As PartyTraderMgr
    Private mobjHarmoniseSystemCodeMgr As HarmoniseSystemCodeMgr
    ''' <summary>
    ''' Dim at class level declares a Private field, the same as the Private lines around it.
    ''' </summary>
    Dim mfs As FileStream
    Dim mdsMenuLoad As DataSet
    Private mstrCommunicationPath As String
    Private mbolPrintIndicator As Boolean
    Private mstrPanelTitle As String
    Dim frmscr As frmBackupSplash

    Private CheckDefaultPath As String
    Private CheckDBPath As String
    ''' <summary>
    ''' A Date field starts at DateTime.MinValue (1 January of year 1) until assigned, which any
    ''' comparison against the current time must take into account.
    ''' </summary>
    Private CheckDBScantime As Date
    ''' <summary>
    ''' Integer fields start at 0, so 0 cannot tell "never set" apart from a real zero value.
    ''' </summary>
    Private CheckDBIndicator As Integer
    Private CheckMnlIndicator As Integer
    Private mbolBackupInstance As Boolean
    Private mstrCalnorixAnnouncementMessage As String
    Private mbolShowSystemDown As Boolean
    Private mbolShowSystemUp As Boolean
    Private mbolShowSystemAnouncement As Boolean
    Private mbolURLState As Boolean
    Private mbolLoaded As Boolean
    Private bolTerminalService As Boolean
    ''' <summary>
    ''' Keeping the delegate in a field means the same instance can later be passed to
    ''' RemoveHandler. If it is attached to SystemEvents.SessionEnding, which is a static event, it
    ''' keeps this form reachable until it is removed.
    ''' </summary>
    Private handler As SessionEndingEventHandler
    Friend WithEvents sbarPanAHTN As ToolStripLabel
    Private mbolRateCompleted As Boolean
    Private mstrDatabaseName As String
    Private mstrDownloadingFileNameInfo As String
    Private mstrImportFilePath As String
    ''' <summary>
    ''' Point in time for the maintenance schedule, used together with the TimeSpan fields below,
    ''' which start at TimeSpan.Zero.
    ''' </summary>
    Private TradEConnectMaintenanceTarget As DateTime
    Dim mobjTradEConnectMaintenanceState As TradEConnectMaintenanceState
    Dim TradEConnectMaintenanceTime As TimeSpan
    Dim TradEConnectMaintenanceWaitingInterval As TimeSpan
    Dim TradEConnectMaintenanceAllJobsCompleted As Boolean
    Friend WithEvents sbarPanGSTRate As ToolStripLabel
    Friend WithEvents ToolStripSeparator11 As ToolStripSeparator
    Friend WithEvents tsbGSTSearch As ToolStripButton
    Friend WithEvents GetPermitsToolStripMenuItem As ToolStripMenuItem
    Dim TradEConnectAnnouncementStartTime As DateTime
    ''' <summary>
    ''' An untyped ArrayList holds items as Object, so each item must be cast back when read. The
    ''' field is Nothing until a list is created.
    ''' </summary>
    Dim marrDownloadedPermitDatas As System.Collections.ArrayList
#End Region

#Region "Component Designer generated code"

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' MainMenu is the older menu control, kept alongside the ToolStrip-based menus declared above.
    ''' </summary>
    Friend WithEvents mnuTradEConnect As System.Windows.Forms.MainMenu
    Friend WithEvents PaneCaption1 As CalnoRix.Windows.Control.Base.PaneCaption
    Friend WithEvents PnlPartyTrader1 As pnlPartyTrader
    Friend WithEvents PnlHarmoniseSystemCode1 As pnlHarmoniseSystemCode
    Friend WithEvents PnlOldHarmoniseSystemCode1 As pnlOldHarmoniseSystemCode
    Friend WithEvents PnlNewHarmoniseSystemCode1 As pnlNewHarmoniseSystemCode
    Friend WithEvents PnlSingaporePlace1 As pnlSingaporePlace
    Friend WithEvents PnlAccount1 As pnlAccount
    Friend WithEvents PnlOldCurrencyExchangeRate1 As pnlOldCurrencyExchangeRate
    Friend WithEvents PnlCountry1 As pnlCountry
    Friend WithEvents PnlCurrencyExchangeRate1 As pnlCurrencyExchangeRate
    Friend WithEvents PnlProhibitionOrderType1 As pnlProhibitionOrderType
    Friend WithEvents PnlInternationalPort1 As pnlInternationalPort
    Friend WithEvents PnlUnitOfMeasurement1 As pnlUnitOfMeasurement
    Friend WithEvents PnlTextileCategory1 As pnlTextileCategory
    Friend WithEvents PnlCASCProduct1 As pnlCASCProduct
    Friend WithEvents PnlPermitApprovalCode1 As pnlPermitApprovalCode
    Friend WithEvents PnlUENPartyTrader1 As PnlPartyTraderUEN
    Friend WithEvents pnlCustomsProcedureCode1 As pnlCustomsProcedureCode
    Friend WithEvents pnlDataAdapterExplorer1 As pnlDataAdapterExplorer
    ''' <summary>
    ''' Archive and restore forms held as fields, so the same instance can be reused rather than
    ''' created on each use.
    ''' </summary>
    Friend WithEvents frmArchive As CalnoRix.ArchiveRestore.frmArchive
    Friend WithEvents frmRestore As CalnoRix.ArchiveRestore.frmRetsore
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ttipTradeNetUpdates As System.Windows.Forms.ToolTip
#End Region

#Region "Pop-Up Notifier Declare"
    ''' <summary>
    ''' Three separate notifier instances, so update, communication and announcement pop-ups can be
    ''' shown and hidden independently.
    ''' </summary>
    Friend WithEvents UpdateNotifier As TaskBarNotifier
    Friend WithEvents CommunicationMHXNotifier As TaskBarNotifier
    Friend WithEvents AnnouncementNotifier As TaskBarNotifier
#End Region
    ''' <summary>
    ''' Boolean fields start as False until assigned.
    ''' </summary>
    Private bolfrmBWClosed As Boolean
#Region "Platform Invoke"
    ''' <summary>
    ''' With a Declare statement the DLL is loaded on the first call. If XBalloonMsgDll.dll cannot
    ''' be found, a DllNotFoundException is thrown at that call, not at startup. A Declare without
    ''' Ansi, Unicode or Auto marshals String arguments as ANSI.
    ''' </summary>
    Public Declare Function XBalloonMsgShow Lib "XBalloonMsgDll.dll" (ByVal lpszTitle As String, ByVal lpszMsg As String, ByVal hCtrl As Integer, ByVal hParent As Integer, ByVal hInstance As Integer, ByVal hIcon As Integer, ByVal bUseBalloonTips As Integer, ByVal nTimeOutSeconds As Integer, ByVal pRect As Integer, ByVal bSubclassParent As Integer) As Integer
    ''' <summary>
    ''' Calling the Windows API with -1 for both sizes asks Windows to trim the process working set.
    ''' It returns nonzero on success.
    ''' </summary>
    Public Declare Function SetProcessWorkingSetSize Lib "kernel32.dll" (ByVal process As IntPtr, ByVal minimumWorkingSetSize As Integer, ByVal maximumWorkingSetSize As Integer) As Integer
    ''' <summary>
    ''' Returns the handle of the parent window, or 0 when the window has no parent or the call
    ''' fails.
    ''' </summary>
    Private Declare Function GetParent Lib "user32.dll" (ByVal hwnd As Integer) As Integer
    ''' <summary>
    ''' Fills the structure passed ByRef with the cursor position in screen coordinates and returns
    ''' nonzero on success.
    ''' </summary>
    Private Declare Function GetCursorPos Lib "User32" (ByRef lpPoint As POINTAPI) As Integer
    ''' <summary>
    ''' Takes screen coordinates, such as those from GetCursorPos, and returns the handle of the
    ''' window under that point, or 0 if there is none.
    ''' </summary>
    Private Declare Function WindowFromPoint Lib "User32" (ByVal X As Integer, ByVal Y As Integer) As Integer
#End Region
    ''' <summary>
    ''' &amp;H11 is 17 in decimal, the Windows message sent when the session asks running
    ''' applications whether it may end. It is declared Shared rather than Const, so its value could
    ''' still be reassigned.
    ''' </summary>
    Private Shared WM_QUERYENDSESSION As Integer = &H11
    ''' <summary>
    ''' Because it is Shared, a single value is seen by every instance of frmMain. The explicit
    ''' False matches the default value.
    ''' </summary>
    Private Shared systemShutdown As Boolean = False

End Class
