' Switches which data panel fills the main form's Panel1 according to a navigation shortcut
' string, and loads that panel's data when it is shown. Navigate walks Panel1's child controls,
' docks the panel matching the shortcut through DockPanel and moves each other listed panel
' off-screen through UnDockPanel, writing an audit trail entry for most selections. DockPanel then
' dispatches by control name to per-panel helpers, which always run in the order title, list,
' combo columns, and every list load shares the form's TradEConnectProgressBar. The remaining
' handlers forward ObjectChanged events to the matching panels and clear the party trader form
' field when that form closes. Visible is never set to False here, so which panel the user sees
' depends only on docking and position.
Imports System.Data.SqlClient
Imports CalnoRix.ArchiveRestore.DBCommon
Imports CalnoRix.ArchiveRestore.DBArchiveRestore
Imports CalnoRix.Utilities
Imports CalnoRix.Reports

Imports TradEConnectUC

Imports TradEConnect.TradEConnectConst

Imports TradEConnectDC

Imports TradEPermit.UC.Others
Imports CalnoRix.Windows.Control.Base.Others
Imports TradEConnect.Configuration

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Panel Handles"

    ''' <summary>
    ''' Shows the panel tied to Shortcut and pushes every other recognised panel out of view. The
    ''' shortcuts tested below are all different strings, so at most one panel docks per call. A
    ''' shortcut that matches none of them undocks every listed panel and leaves nothing filling
    ''' Panel1.
    ''' </summary>
    Private Sub Navigate(ByVal Shortcut As String)
        ' Declaration of variables
        Dim ctlControl As System.Windows.Forms.Control
        ' Used only by the PnlMessage1 branch, to build the path of the help file it hosts.
        Dim strFileName As String = String.Empty
        ' A new Reports object is created for each audit write and dropped right after, so no
        ' instance survives between calls.
        Dim objReports As CalnoRix.Reports.Reports

        ' Handles the navigating of panels
        For Each ctlControl In Panel1.Controls
            With ctlControl

                ' Controls that are neither PaneRight nor UserControl, such as labels or
                ' splitters, are skipped and keep their layout.
                If TypeOf ctlControl Is CalnoRix.Windows.Control.Base.PaneRight Or TypeOf ctlControl Is System.Windows.Forms.UserControl Then
                    ' Cases are matched against the controls' Name strings, so renaming a panel in
                    ' the designer needs the same change here and in DockPanel; a panel whose name
                    ' is not listed is neither docked nor moved.
                    Select Case ctlControl.Name
                        Case "PnlPartyTrader1"
                            ' Every listed panel is made visible whether or not it is selected;
                            ' the unselected ones are hidden only by UnDockPanel moving them
                            ' off-screen.
                            PnlPartyTrader1.Visible = True

                            ' For example, Shortcut "Party/Trader Profile" docks this panel, while
                            ' "UEN Party/Trader Profile" falls to the Else branch here and docks
                            ' PnlUENPartyTrader1 in its own case.
                            If Shortcut = "Party/Trader Profile" Then
                                DockPanel(PnlPartyTrader1)
                                '--Insert Audit Trail
                                objReports = New CalnoRix.Reports.Reports()
                                ' The CR number and user ID come from the status bar panels' text.
                                ' The entry is written after DockPanel returns, and DockPanel
                                ' catches its own exceptions, so the audit row is written even
                                ' when loading the panel's data failed.
                                objReports.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "Party Trader", "Selected Party Trader")
                                objReports = Nothing
                                '--End Insert Audit Trail
                            Else
                                UnDockPanel(PnlPartyTrader1, ctlControl)
                            End If

                        Case "PnlUENPartyTrader1"
                            PnlUENPartyTrader1.Visible = True

                            If Shortcut = "UEN Party/Trader Profile" Then
                                ' The audit entry below uses the same "Party Trader" labels as the
                                ' non-UEN panel.
                                DockPanel(PnlUENPartyTrader1)
                                '--Insert Audit Trail
                                objReports = New CalnoRix.Reports.Reports()
                                objReports.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "Party Trader", "Selected Party Trader")
                                objReports = Nothing
                                '--End Insert Audit Trail
                            Else
                                UnDockPanel(PnlUENPartyTrader1, ctlControl)
                            End If

                        Case "PnlCurrencyExchangeRate1"
                            PnlCurrencyExchangeRate1.Visible = True

                            ' The shortcut text says "Current" while the panel and audit label use
                            ' the exchange-rate names; only this exact string docks the panel.
                            If Shortcut = "Current Exchange Rate" Then
                                DockPanel(PnlCurrencyExchangeRate1)
                                '--Insert Audit Trail
                                objReports = New CalnoRix.Reports.Reports()
                                objReports.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "Current Exchange Rate", "Selected Current Exchange Rate")
                                objReports = Nothing
                                '--End Insert Audit Trail
                            Else
                                UnDockPanel(PnlCurrencyExchangeRate1, ctlControl)
                            End If
                        Case "PnlOldCurrencyExchangeRate1"
                            PnlOldCurrencyExchangeRate1.Visible = True

                            ' Historical rates get their own panel instance, loaded through the
                            ' Old helpers further down.
                            If Shortcut = "Old Exchange Rate" Then
                                DockPanel(PnlOldCurrencyExchangeRate1)
                                '--Insert Audit Trail
                                objReports = New CalnoRix.Reports.Reports()
                                objReports.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "Old Exchange Rate", "Selected Old Exchange Rate")
                                objReports = Nothing
                                '--End Insert Audit Trail
                            Else
                                UnDockPanel(PnlOldCurrencyExchangeRate1, ctlControl)
                            End If

                        Case "PnlHarmoniseSystemCode1"
                            PnlHarmoniseSystemCode1.Visible = True

                            ' Two shortcuts lead here: "Harmonise System Code" and "Harmonise
                            ' System Code - AHTN2022" both dock this panel and write the same
                            ' audit entry.
                            If Shortcut = "Harmonise System Code" Or Shortcut = "Harmonise System Code - AHTN2022" Then
                                DockPanel(PnlHarmoniseSystemCode1)
                                '--Insert Audit Trail
                                objReports = New CalnoRix.Reports.Reports()
                                objReports.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "Harmonise System Code", "Selected Harmonise System Code")
                                objReports = Nothing
                                '--End Insert Audit Trail
                            Else
                                UnDockPanel(PnlHarmoniseSystemCode1, ctlControl)
                            End If

                        Case "PnlOldHarmoniseSystemCode1"
                            PnlOldHarmoniseSystemCode1.Visible = True

                            ' Only the "AHTN2017" shortcut reaches this panel, and its audit entry
                            ' carries that suffix.
                            If Shortcut = "Harmonise System Code - AHTN2017" Then
                                DockPanel(PnlOldHarmoniseSystemCode1)
                                '--Insert Audit Trail
                                objReports = New CalnoRix.Reports.Reports()
                                objReports.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "Harmonise System Code - AHTN2017", "Selected Harmonise System Code")
                                objReports = Nothing
                                '--End Insert Audit Trail
                            Else
                                UnDockPanel(PnlOldHarmoniseSystemCode1, ctlControl)
                            End If

                        Case "PnlNewHarmoniseSystemCode1"
                            PnlNewHarmoniseSystemCode1.Visible = True

                            ' Only the "Harmonise System Code - New" shortcut reaches this panel;
                            ' "AHTN2022" appears here only as the audit label text.
                            If Shortcut = "Harmonise System Code - New" Then
                                DockPanel(PnlNewHarmoniseSystemCode1)
                                '--Insert Audit Trail
                                objReports = New CalnoRix.Reports.Reports()
                                objReports.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "Harmonise System Code - AHTN2022", "Selected Harmonise System Code")
                                objReports = Nothing
                                '--End Insert Audit Trail
                            Else
                                UnDockPanel(PnlNewHarmoniseSystemCode1, ctlControl)
                            End If

                        Case "PnlSingaporePlace1"
                            PnlSingaporePlace1.Visible = True

                            If Shortcut = "Singapore Place Code" Then
                                DockPanel(PnlSingaporePlace1)
                                '--Insert Audit Trail
                                objReports = New CalnoRix.Reports.Reports()
                                objReports.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "Singapore Place", "Selected Singapore Place")
                                objReports = Nothing
                                '--End Insert Audit Trail
                            Else
                                UnDockPanel(PnlSingaporePlace1, ctlControl)
                            End If

                        Case "PnlTextileCategory1"
                            PnlTextileCategory1.Visible = True

                            If Shortcut = "Textile Category Code" Then
                                DockPanel(PnlTextileCategory1)
                                '--Insert Audit Trail
                                objReports = New CalnoRix.Reports.Reports()
                                objReports.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "Textile Category", "Selected Textile Category")
                                objReports = Nothing
                                '--End Insert Audit Trail
                            Else
                                UnDockPanel(PnlTextileCategory1, ctlControl)
                            End If

                        Case "PnlCountry1"
                            PnlCountry1.Visible = True

                            If Shortcut = "Country Code" Then
                                DockPanel(PnlCountry1)
                                '--Insert Audit Trail
                                objReports = New CalnoRix.Reports.Reports()
                                objReports.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "Country", "Selected Country")
                                objReports = Nothing
                                '--End Insert Audit Trail
                            Else
                                UnDockPanel(PnlCountry1, ctlControl)
                            End If

                        Case "PnlUnitOfMeasurement1"
                            PnlUnitOfMeasurement1.Visible = True

                            If Shortcut = "Unit of Measurement Code" Then
                                DockPanel(PnlUnitOfMeasurement1)
                                '--Insert Audit Trail
                                objReports = New CalnoRix.Reports.Reports()
                                objReports.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "Unit of Measurement", "Selected Unit of Measurement")
                                objReports = Nothing
                                '--End Insert Audit Trail
                            Else
                                UnDockPanel(PnlUnitOfMeasurement1, ctlControl)
                            End If

                        Case "PnlInternationalPort1"
                            PnlInternationalPort1.Visible = True

                            If Shortcut = "Port Code" Then
                                DockPanel(PnlInternationalPort1)
                                '--Insert Audit Trail
                                objReports = New CalnoRix.Reports.Reports()
                                objReports.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "International Port", "Selected International Port")
                                objReports = Nothing
                                '--End Insert Audit Trail
                            Else
                                UnDockPanel(PnlInternationalPort1, ctlControl)
                            End If

                        Case "PnlProhibitionOrderType1"
                            PnlProhibitionOrderType1.Visible = True

                            If Shortcut = "PO Type Code" Then
                                DockPanel(PnlProhibitionOrderType1)
                                '--Insert Audit Trail
                                objReports = New CalnoRix.Reports.Reports()
                                objReports.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "Prohibition Order", "Selected Prohibition Order")
                                objReports = Nothing
                                '--End Insert Audit Trail
                            Else
                                UnDockPanel(PnlProhibitionOrderType1, ctlControl)
                            End If

                        Case "PnlAccount1"
                            PnlAccount1.Visible = True

                            If Shortcut = "User Profile" Then
                                ' Runs before DockPanel, so whatever it prepares is in place
                                ' before the account panel's title, list and combo columns load.
                                LoadAccountCRNumber()
                                DockPanel(PnlAccount1)
                                '--Insert Audit Trail
                                objReports = New CalnoRix.Reports.Reports()
                                objReports.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "Account", "Selected Account")
                                objReports = Nothing
                                '--End Insert Audit Trail
                            Else
                                UnDockPanel(PnlAccount1, ctlControl)
                            End If

                        Case "PnlCASCProduct1"
                            PnlCASCProduct1.Visible = True

                            If Shortcut = "CASC Product Code" Then
                                DockPanel(PnlCASCProduct1)
                                '--Insert Audit Trail
                                objReports = New CalnoRix.Reports.Reports()
                                objReports.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "CASC Product", "Selected CASC Product")
                                objReports = Nothing
                                '--End Insert Audit Trail
                            Else
                                UnDockPanel(PnlCASCProduct1, ctlControl)
                            End If

                        Case "PnlPermitApprovalCode1"
                            PnlPermitApprovalCode1.Visible = True

                            If Shortcut = "Permit Condition Code" Then
                                DockPanel(PnlPermitApprovalCode1)
                                '--Insert Audit Trail
                                objReports = New CalnoRix.Reports.Reports()
                                objReports.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "Permit Approval Code", "Selected Permit Approval Code")
                                objReports = Nothing
                                '--End Insert Audit Trail
                            Else
                                UnDockPanel(PnlPermitApprovalCode1, ctlControl)
                            End If

                        ' This panel name starts with a lowercase "pnl", and the case label must
                        ' match it exactly.
                        Case "pnlCustomsProcedureCode1"
                            pnlCustomsProcedureCode1.Visible = True

                            If Shortcut = "Customs Procedure Code" Then
                                DockPanel(pnlCustomsProcedureCode1)
                                '--Insert Audit Trail
                                objReports = New CalnoRix.Reports.Reports()
                                objReports.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "Customs Procedure Code", "Selected Customs Procedure Code")
                                objReports = Nothing
                                '--End Insert Audit Trail
                            Else
                                UnDockPanel(pnlCustomsProcedureCode1, ctlControl)
                            End If

                        Case "pnlDataAdapterExplorer1"
                            pnlDataAdapterExplorer1.Visible = True

                            ' This panel is loaded in DockPanel by calling its own methods
                            ' directly rather than through helper methods of this form.
                            If Shortcut = "TradeNet Messages" Then
                                DockPanel(pnlDataAdapterExplorer1)
                                '--Insert Audit Trail
                                objReports = New CalnoRix.Reports.Reports()
                                objReports.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "TradeNet Messages", "Selected TradeNet Messages")
                                objReports = Nothing
                                '--End Insert Audit Trail
                            Else
                                UnDockPanel(pnlDataAdapterExplorer1, ctlControl)
                            End If

                        ' Neither this panel nor PnlMain1 writes an audit trail entry, and
                        ' DockPanel has no load step for them; only their dock state changes.
                        Case "PnlMessage1"
                            PnlMessage1.Visible = True

                            ' One panel serves several shortcuts: the help entries each choose a
                            ' file for it to host, and any other shortcut undocks it.
                            Select Case Shortcut
                                Case "IPT Message"
                                    ' Docks without assigning FileName or calling Host, so the
                                    ' panel keeps whatever content it already has.
                                    DockPanel(PnlMessage1)

                                Case "1. Overview of TradeNet ver 4.0"
                                    ' The folder path and file name are joined with no separator
                                    ' added, so mstrHTMLPath must end with one; for example
                                    ' "C:\Help\" & "Overview.gif" gives "C:\Help\Overview.gif",
                                    ' whereas "C:\Help" would give "C:\HelpOverview.gif".
                                    strFileName = mstrHTMLPath & "Overview.gif"

                                    ' FileName is assigned before Host, because Host is the step
                                    ' that loads the file into the panel; docking comes last so
                                    ' the panel appears with the new content.
                                    PnlMessage1.FileName = strFileName
                                    PnlMessage1.Host()
                                    DockPanel(PnlMessage1)

                                Case "2. Diagram for Import/Export/Transhipment In General"
                                    strFileName = mstrHTMLPath & "Map4.gif"

                                    PnlMessage1.FileName = strFileName
                                    PnlMessage1.Host()
                                    DockPanel(PnlMessage1)

                                Case "3a. Flow Chart for Payment of GST or Duty/GST"
                                    strFileName = mstrHTMLPath & "Payment of GSTorDuty.gif"

                                    PnlMessage1.FileName = strFileName
                                    PnlMessage1.Host()
                                    DockPanel(PnlMessage1)

                                Case "3b. Legend of Flow Chart for Payment of GST or Duty/GST"
                                    ' GIF and PDF files go through the same FileName and Host
                                    ' path; the extension alone tells them apart.
                                    strFileName = mstrHTMLPath & "Payment of GSTorDuty.pdf"

                                    PnlMessage1.FileName = strFileName
                                    PnlMessage1.Host()
                                    DockPanel(PnlMessage1)

                                Case "4a. Chart for TradeNet ver 4.0 Message Processing"
                                    strFileName = mstrHTMLPath & "TradeNet Processing.gif"

                                    PnlMessage1.FileName = strFileName
                                    PnlMessage1.Host()
                                    DockPanel(PnlMessage1)

                                Case "4b. Legend of Chart for TradeNet ver 4.0 Message Processing"
                                    strFileName = mstrHTMLPath & "TradeNet v4 Message Spec.pdf"

                                    PnlMessage1.FileName = strFileName
                                    PnlMessage1.Host()
                                    DockPanel(PnlMessage1)

                                Case "5. Use of CASC Product Code/Sub CASC Product Code"
                                    strFileName = mstrHTMLPath & "UseofCASCCode.pdf"

                                    PnlMessage1.FileName = strFileName
                                    PnlMessage1.Host()
                                    DockPanel(PnlMessage1)

                                Case "6. Mapping of TradeNet ver 3 to ver 4 Messages"
                                    strFileName = mstrHTMLPath & "TradeNet3V4.pdf"

                                    PnlMessage1.FileName = strFileName
                                    PnlMessage1.Host()
                                    DockPanel(PnlMessage1)

                                ' Any shortcut that is not a message entry, including every other
                                ' panel's shortcut, pushes this panel off-screen.
                                Case Else
                                    UnDockPanel(PnlMessage1, ctlControl)
                            End Select

                        Case "PnlMain1"
                            PnlMain1.Visible = True

                            ' "None" is the shortcut that brings back the main panel; any real
                            ' selection undocks it.
                            If Shortcut = "None" Then
                                DockPanel(PnlMain1)
                            Else
                                UnDockPanel(PnlMain1, ctlControl)
                            End If

                    End Select
                End If
            End With
        Next
    End Sub

    ''' <summary>
    ''' Fills Panel1 with the given panel and then loads its data through the three steps for that
    ''' panel's name. Public, so it can also be called from outside Navigate with any Panel1
    ''' control.
    ''' </summary>
    Public Sub DockPanel(ByVal objControl As System.Windows.Forms.Control)
        Try
            ' Docking is applied before any data loads, so a panel whose loading throws still
            ' stays docked and shown.
            objControl.Dock = Windows.Forms.DockStyle.Fill

            ' Each case runs title, list, then combo columns; a name with no case, such as
            ' PnlMessage1 or PnlMain1, is only docked.
            Select Case objControl.Name

                Case "PnlPartyTrader1"
                    LoadTitlePartyTrader()
                    LoadListPartyTrader()
                    FillComboColumnPartyTrader()

                Case "PnlCurrencyExchangeRate1"
                    LoadTitleCurrentCurrencyExchangeRate()
                    LoadListCurrentCurrencyExchangeRate()
                    FillComboColumnCurrentCurrencyExchangeRate()

                Case "PnlOldCurrencyExchangeRate1"
                    LoadTitleOldCurrencyExchangeRate()
                    LoadListOldCurrencyExchangeRate()
                    FillComboColumnOldCurrencyExchangeRate()

                Case "PnlHarmoniseSystemCode1"
                    LoadTitleHarmoniseSystemCode()
                    LoadListHarmoniseSystemCode()
                    FillComboColumnHarmoniseSystemCode()

                Case "PnlOldHarmoniseSystemCode1"
                    LoadTitleOldHarmoniseSystemCode()
                    LoadListOldHarmoniseSystemCode()
                    FillComboColumnOldHarmoniseSystemCode()

                Case "PnlNewHarmoniseSystemCode1"
                    LoadTitleNewHarmoniseSystemCode()
                    LoadListNewHarmoniseSystemCode()
                    FillComboColumnNewHarmoniseSystemCode()

                Case "PnlSingaporePlace1"
                    LoadTitleSingaporePlace()
                    LoadListSingaporePlace()
                    FillComboColumnSingaporePlace()

                Case "PnlTextileCategory1"
                    LoadTitleTextileCategory()
                    LoadListTextileCategory()
                    FillComboColumnTextileCategory()

                Case "PnlCountry1"
                    LoadTitleCountry()
                    LoadListCountry()
                    FillComboColumnCountry()

                Case "PnlUnitOfMeasurement1"
                    LoadTitleUnitOfMeasurement()
                    LoadListUnitOfMeasurement()
                    FillComboColumnUnitOfMeasurement()

                Case "PnlInternationalPort1"
                    LoadTitleInternationalPort()
                    LoadListInternationalPort()
                    FillComboColumnInternationalPort()

                Case "PnlProhibitionOrderType1"
                    LoadTitleProhibitionOrderType()
                    LoadListProhibitionOrderType()
                    FillComboColumnProhibitionOrderType()

                Case "PnlAccount1"
                    LoadTitleAccount()
                    LoadListAccount()
                    FillComboColumnAccount()

                Case "PnlPermitApprovalCode1"
                    LoadTitlePermitApprovalCode()
                    LoadListPermitApprovalCode()
                    FillComboColumnPermitApprovalCode()

                Case "PnlCASCProduct1"
                    LoadTitleCASCProduct()
                    LoadListCASCProduct()
                    FillComboColumnCASCProduct()

                Case "PnlUENPartyTrader1"
                    LoadTitleUENPartyTrader()
                    LoadListUENPartyTrader()
                    FillComboColumnUENPartyTrader()

                Case "pnlCustomsProcedureCode1"
                    LoadTitleCustomsProcedureCode()
                    LoadListCustomsProcedureCode()
                    FillComboColumnCustomsProcedureCode()

                Case "pnlDataAdapterExplorer1"
                    pnlDataAdapterExplorer1.LoadTitle()
                    ' The shared progress bar is assigned after the title loads and before the
                    ' list loads, so the list load can use it.
                    pnlDataAdapterExplorer1.MainProgressBar = TradEConnectProgressBar
                    pnlDataAdapterExplorer1.LoadList()
                    pnlDataAdapterExplorer1.FillComboColumns()

            End Select
        Catch ex As Exception
            ' The exception event log is written only when the current Windows user is in the
            ' built-in Administrators role.
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRixExceptionEvent.Log(ex)
            End If

            ' The error database entry is written for every caught exception, whatever the user's
            ' role. The exception is not rethrown, so Navigate carries on with the remaining
            ' panels.
            ErrorDatabase.LogException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Takes a panel out of view without hiding it. The second parameter is not read here.
    ''' </summary>
    Private Sub UnDockPanel(ByVal objControl As System.Windows.Forms.Control, ByVal objNavControl As System.Windows.Forms.Control)
        ' A control docked with Fill has its bounds set by layout, so docking must be cleared
        ' before a Location assignment has any effect.
        objControl.Dock = Windows.Forms.DockStyle.None
        ' Mono gives back the bounds kept from before docking (already 5000, 5000 after a first
        ' undock) without moving the window there: a move through (0, 0) makes the next one real.
        objControl.Location = Drawing.Point.Empty
        ' Moves the panel to (5000, 5000) in Panel1's coordinates, far past the visible area,
        ' while Visible stays True.
        objControl.Location = New Drawing.Point(5000, 5000)
    End Sub

#End Region

#Region "Customs Procedure Code"

    ''' <summary>
    ''' Each panel region below follows the same three helpers that DockPanel calls in order:
    ''' LoadTitle, then LoadList with the shared progress bar, then FillComboColumns.
    ''' </summary>
    Private Sub LoadTitleCustomsProcedureCode()
        pnlCustomsProcedureCode1.LoadTitle()
    End Sub

    Private Sub LoadListCustomsProcedureCode()
        ' The shared progress bar is assigned before LoadList so the list load can use it; every
        ' LoadList helper in this file keeps that order.
        pnlCustomsProcedureCode1.MainProgressBar = TradEConnectProgressBar
        pnlCustomsProcedureCode1.LoadList()
    End Sub

    Private Sub FillComboColumnCustomsProcedureCode()
        pnlCustomsProcedureCode1.FillComboColumns()
    End Sub

    ''' <summary>
    ''' Passes each ObjectChanged event of the customs procedure code object straight to the panel,
    ''' with the original sender and arguments.
    ''' </summary>
    Private Sub mobjCustomsProcedureCode_ObjectChanged(ByVal sender As Object, ByVal e As ChangedEventArgs) Handles mobjCustomsProcedureCode.ObjectChanged
        pnlCustomsProcedureCode1.ObjectHasChange(sender, e)
    End Sub

#End Region

#Region "Party Trader Panel"

    Private Sub LoadTitlePartyTrader()
        ' The party trader and exchange rate panels take the form's mstrPanelTitle, while the
        ' other panels load their title without an argument.
        PnlPartyTrader1.LoadTitle(mstrPanelTitle)
    End Sub

    Private Sub LoadListPartyTrader()
        PnlPartyTrader1.MainProgressBar = TradEConnectProgressBar
        PnlPartyTrader1.LoadList()
    End Sub

    Private Sub FillComboColumnPartyTrader()
        PnlPartyTrader1.FillComboColumns()
    End Sub

    Private Sub mobjPartyTrader_ObjectChanged(ByVal sender As Object, ByVal e As ChangedEventArgs) Handles mobjPartyTrader.ObjectChanged
        ' Party trader change notifications reach this panel here; the UEN handler below
        ' subscribes to the same event.
        PnlPartyTrader1.ObjectHasChange(sender, e)
    End Sub

    Private Sub mfrmPartyTrader_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles mfrmPartyTrader.Closed
        ' Clears the field when the form closes, so it no longer refers to a closed form.
        mfrmPartyTrader = Nothing
    End Sub

#End Region

#Region "UEN Party Trader Panel"

    Private Sub LoadTitleUENPartyTrader()
        PnlUENPartyTrader1.LoadTitle(mstrPanelTitle)
    End Sub

    Private Sub LoadListUENPartyTrader()
        PnlUENPartyTrader1.MainProgressBar = TradEConnectProgressBar
        PnlUENPartyTrader1.LoadList()
    End Sub

    Private Sub FillComboColumnUENPartyTrader()
        PnlUENPartyTrader1.FillComboColumns()
    End Sub

    ''' <summary>
    ''' This handler is bound to mobjPartyTrader's ObjectChanged, the same event as the handler
    ''' above, so a party trader change is passed to both the party trader and the UEN panel.
    ''' </summary>
    Private Sub mobjUENPartyTrader_ObjectChanged(ByVal sender As Object, ByVal e As ChangedEventArgs) Handles mobjPartyTrader.ObjectChanged
        PnlUENPartyTrader1.ObjectHasChange(sender, e)
    End Sub

#End Region

#Region "Exchange Rate Panels"

#Region "Current Exchange Rate"

    Private Sub LoadTitleCurrentCurrencyExchangeRate()
        PnlCurrencyExchangeRate1.LoadTitle(mstrPanelTitle)
        ' The state flag is set in the title step, so it is already True when LoadList(True) runs
        ' in the next step.
        PnlCurrencyExchangeRate1.CurrencyExchangeRateState = True
    End Sub

    Private Sub LoadListCurrentCurrencyExchangeRate()
        PnlCurrencyExchangeRate1.MainProgressBar = TradEConnectProgressBar
        ' Unlike the old-rate panel, this one passes True to LoadList.
        PnlCurrencyExchangeRate1.LoadList(True)
    End Sub

    Private Sub FillComboColumnCurrentCurrencyExchangeRate()
        PnlCurrencyExchangeRate1.FillComboColumns()
    End Sub

#End Region

#Region "Old Exchange Rate"

    Private Sub LoadTitleOldCurrencyExchangeRate()
        PnlOldCurrencyExchangeRate1.LoadTitle(mstrPanelTitle)
    End Sub

    Private Sub LoadListOldCurrencyExchangeRate()
        PnlOldCurrencyExchangeRate1.MainProgressBar = TradEConnectProgressBar
        PnlOldCurrencyExchangeRate1.LoadList()
        ' Here the state flag is set after the list loads, not in the title step as for the
        ' current-rate panel, so LoadList runs before the flag is set to True.
        PnlOldCurrencyExchangeRate1.CurrencyOldExchangeRateState = True
    End Sub

    Private Sub FillComboColumnOldCurrencyExchangeRate()
        PnlOldCurrencyExchangeRate1.FillComboColumns()
    End Sub

#End Region

#End Region

#Region "Harmonise System Code Panels"

    Private Sub LoadTitleHarmoniseSystemCode()
        PnlHarmoniseSystemCode1.LoadTitle()
        ' Each of the three harmonised code panels has its HarmoniseSystemState flag set to True
        ' in the title step, before its list loads.
        PnlHarmoniseSystemCode1.HarmoniseSystemState = True
    End Sub

    Private Sub LoadListHarmoniseSystemCode()
        PnlHarmoniseSystemCode1.MainProgressBar = TradEConnectProgressBar
        PnlHarmoniseSystemCode1.LoadList()
    End Sub

    Private Sub FillComboColumnHarmoniseSystemCode()
        PnlHarmoniseSystemCode1.FillComboColumns()
    End Sub

    Private Sub LoadTitleOldHarmoniseSystemCode()
        PnlOldHarmoniseSystemCode1.LoadTitle()
        ' Same as the main panel's title step, applied to the AHTN2017 panel instance.
        PnlOldHarmoniseSystemCode1.HarmoniseSystemState = True
    End Sub

    Private Sub LoadListOldHarmoniseSystemCode()
        PnlOldHarmoniseSystemCode1.MainProgressBar = TradEConnectProgressBar
        PnlOldHarmoniseSystemCode1.LoadList()
    End Sub

    Private Sub FillComboColumnOldHarmoniseSystemCode()
        PnlOldHarmoniseSystemCode1.FillComboColumns()
    End Sub

    Private Sub LoadTitleNewHarmoniseSystemCode()
        PnlNewHarmoniseSystemCode1.LoadTitle()
        ' Same as the main panel's title step, applied to the panel docked by the "New" shortcut.
        PnlNewHarmoniseSystemCode1.HarmoniseSystemState = True
    End Sub

    Private Sub LoadListNewHarmoniseSystemCode()
        PnlNewHarmoniseSystemCode1.MainProgressBar = TradEConnectProgressBar
        PnlNewHarmoniseSystemCode1.LoadList()
    End Sub

    Private Sub FillComboColumnNewHarmoniseSystemCode()
        PnlNewHarmoniseSystemCode1.FillComboColumns()
    End Sub

#End Region

#Region "Singapore Place Panels"

    Private Sub LoadTitleSingaporePlace()
        ' This panel sets no state flag; its three steps only load title, list and combo columns.
        PnlSingaporePlace1.LoadTitle()
    End Sub

    Private Sub LoadListSingaporePlace()
        PnlSingaporePlace1.MainProgressBar = TradEConnectProgressBar
        PnlSingaporePlace1.LoadList()
    End Sub

    Private Sub FillComboColumnSingaporePlace()
        PnlSingaporePlace1.FillComboColumns()
    End Sub

#End Region

#Region "Textile Category Panels"

    Private Sub LoadTitleTextileCategory()
        PnlTextileCategory1.LoadTitle()
    End Sub

    Private Sub LoadListTextileCategory()
        PnlTextileCategory1.MainProgressBar = TradEConnectProgressBar
        PnlTextileCategory1.LoadList()
    End Sub

    Private Sub FillComboColumnTextileCategory()
        PnlTextileCategory1.FillComboColumns()
    End Sub

#End Region

#Region "Country Panels"

    Private Sub LoadTitleCountry()
        PnlCountry1.LoadTitle()
        ' The country panel's state flag is set in the title step, so it is already True when its
        ' list loads.
        PnlCountry1.CountryState = True
    End Sub

    Private Sub LoadListCountry()
        PnlCountry1.MainProgressBar = TradEConnectProgressBar
        PnlCountry1.LoadList()
    End Sub

    Private Sub FillComboColumnCountry()
        PnlCountry1.FillComboColumns()
    End Sub

#End Region

#Region "Unit Of Measurement Panels"

    Private Sub LoadTitleUnitOfMeasurement()
        PnlUnitOfMeasurement1.LoadTitle()
    End Sub

    Private Sub LoadListUnitOfMeasurement()
        PnlUnitOfMeasurement1.MainProgressBar = TradEConnectProgressBar
        PnlUnitOfMeasurement1.LoadList()
    End Sub

    Private Sub FillComboColumnUnitOfMeasurement()
        PnlUnitOfMeasurement1.FillComboColumns()
    End Sub

#End Region

#Region "Permit Condition Code Panels"

    Private Sub LoadTitlePermitApprovalCode()
        PnlPermitApprovalCode1.LoadTitle()
    End Sub

    Private Sub LoadListPermitApprovalCode()
        PnlPermitApprovalCode1.MainProgressBar = TradEConnectProgressBar
        ' The Permit Condition Code shortcut leads to this panel, which is named for permit
        ' approval codes.
        PnlPermitApprovalCode1.LoadList()
    End Sub

    Private Sub FillComboColumnPermitApprovalCode()
        PnlPermitApprovalCode1.FillComboColumns()
    End Sub

#End Region

#Region "International Port"

    Private Sub LoadTitleInternationalPort()
        PnlInternationalPort1.LoadTitle()
        ' As with the country panel, the state flag is set in the title step, ahead of the list
        ' load.
        PnlInternationalPort1.InternationalPortState = True
    End Sub

    Private Sub LoadListInternationalPort()
        PnlInternationalPort1.MainProgressBar = TradEConnectProgressBar
        PnlInternationalPort1.LoadList()
    End Sub

    Private Sub FillComboColumnInternationalPort()
        PnlInternationalPort1.FillComboColumns()
    End Sub

#End Region

#Region "Prohibition Order Type"

    Private Sub LoadTitleProhibitionOrderType()
        PnlProhibitionOrderType1.LoadTitle()
    End Sub

    Private Sub LoadListProhibitionOrderType()
        PnlProhibitionOrderType1.MainProgressBar = TradEConnectProgressBar
        ' Same list step as the other panels: progress bar first, then LoadList.
        PnlProhibitionOrderType1.LoadList()
    End Sub

    Private Sub FillComboColumnProhibitionOrderType()
        ' Final step DockPanel runs for this panel, after its title and list have loaded.
        PnlProhibitionOrderType1.FillComboColumns()
    End Sub

#End Region

End Class
