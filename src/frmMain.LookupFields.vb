' Holds the form's event-bound fields, a menu tree plus three object-and-form pairs, so that
' handlers in this partial class can attach to them with Handles clauses.
Imports CalnoRix.Reports
Imports TradEConnectUC.TradEConnectUCCore

Partial Public Class frmMain
       Inherits System.Windows.Forms.Form

#Region "Main Menu"

       ''' <summary>
       ''' Because each field is WithEvents, assigning a new instance moves any Handles-bound
       ''' handlers to it, and setting the field to Nothing detaches them.
       ''' </summary>
       Private WithEvents mtvMenu As TreeView
       Private WithEvents mobjPartyTrader As TradEConnectUC.PartyTrader
       Private WithEvents mfrmPartyTrader As TradEConnectUC.PartyTrader.frmPartyTrader
       Private WithEvents mobjHarmoniseSystemCode As TradEConnectUC.HarmoniseSystemCode
       Private WithEvents mfrmHarmoniseSystemCode As TradEConnectUC.HarmoniseSystemCode.frmHarmoniseSystemCode
       Private WithEvents mobjCustomsProcedureCode As TradEConnectUC.CustomsProcedureCodeLinkHS
       Private WithEvents mfrmCustomsProcedureCode As CustomsProcedureCode.frmCustomsProcedureCode

#End Region


End Class
