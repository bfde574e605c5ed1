Imports System.IO
Imports System.Xml
Imports CalnoRix
Imports TradEConnectDC
Imports TradEConnectUC
Imports TradEConnectShared
Imports System.Windows.Forms
Imports Microsoft.Win32

Imports CalnoRix.Utilities.CalnoRixRegReader

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'Added on 16 Jan 2019 for Backup TUR
    'Added on 27 May 2020 for upgrade

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        If m.Msg = WM_QUERYENDSESSION Then
            'There is a Windows QUERYENDSESSION or Windows Shutdown, prior to the WINLOGON being turned off
            'Not only do we set a global flag for this
            'we also want to run the LoginDetails table updates to ensure that the account can log back in
            'if the system is shut down while a user is still logged into TradEConnect
            systemShutdown = True
            ' The login status is updated while Windows is still asking to end the session, before
            ' the base handler lets shutdown proceed.
            UpdateUserLoginStatus()
        End If
        ' The base handler always runs, so every message, including the shutdown query, still gets
        ' its default handling.
        MyBase.WndProc(m)
    End Sub

    Private Sub SetupPublicVariableValues()
        'Described all the static values about the application to be displayed in the 'pnlMain' control
        'FORMAT for pstrAppVersion = "major.minor.modification.minorrevision"         e.g. 2.1.4.9
        pstrAppVersion = CStr(My.Application.Info.Version.Major) & "." & CStr(My.Application.Info.Version.Minor) & "." & CStr(My.Application.Info.Version.Build) & "." & CStr(My.Application.Info.Version.MinorRevision)
        pstrAppCompanyPhone = "65550100"
        pstrAppCompanyFax = "65550101"
        pstrAppCompanyEmail = "support@vendor.example"
        pstrAppCompanyURL = "http://www.vendor.example"
    End Sub

    Private Sub SetupConfigForNetworkVersion()
        If CalnoRix.Utilities.CalnoRixRegReader.getDatabaseIsLocal = False Then
            'Check for the existence of the Database Configuration file 'CalnorixConfig.ini
            If System.IO.File.Exists(CalnoRix.Utilities.CalnoRixRegReader.getSystemDirectory & "CalnorixConfig.ini") = False Then
                'Not Exists. Show the configuration setting for the user to configure as this is networked version
                Dim frmDBConfig As New frmDatabaseConfiguration
                ' The dialog is modal, so loading waits until the user closes it, before the
                ' database check further on.
                frmDBConfig.ShowDialog()
            End If
        End If
    End Sub

    Private Sub SetupEnableOrDisableFeatures()
        'To disable features that is not applicable for our application
        'To enable features that has been commented so that it can be brought back
        tsbToolsUtilities.DropDownItems("tsmDataIntegration").Visible = True
    End Sub
    Private Sub FillSystemConfiguration(strCRNumber As String)
        Dim objConfig As TradEConnectShared.Interfaces.IConfiguration
        Dim strConfig As Structures.structConfiguration
        Dim strConfigFile As String
        strConfigFile = ""

        ' objConfig is a new local that is always Nothing here, so the configuration is always
        ' loaded.
        If objConfig Is Nothing Then
            ' Create a new instance of the configuration dc
            objConfig = New ConfigurationDC

            ' Load up the configuration
            strConfig = objConfig.LoadRecord(strCRNumber)
            objConfig = Nothing
        End If

        ' The rate is wrapped for display. For example, a stored rate of 7 shows as "GST Rate:
        ' 7%".
        pstrGSTRate = "GST Rate: " & strConfig.GSTRate & "%"
    End Sub
    ''' <summary>
    ''' Order matters here. Database configuration comes before the database check, the table
    ''' changes come before login, and the data updates come after login because they use the
    ''' logged-in company. Every End terminates the process at once without running the rest.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Hide the application form
        Me.Visible = False

        'Setup Application General Text Information in pnlMain
        SetupPublicVariableValues()
        SetupEnableOrDisableFeatures()
        SetupConfigForNetworkVersion()

        'Here I am displaying a splash screen containing the information of this application suite 
        Dim sp As New frmSplashScreen
        sp.Show()   'show your splash screen
        sp.Update() 'update in case main code takes too long
        Application.DoEvents() 'let the splash paint before the wait (Mono draws it only from its paint messages)
        ' This sleep blocks the UI thread for two seconds, so nothing else in the load runs until
        ' the splash closes.
        System.Threading.Thread.Sleep(2000) 'close sp after 2000ms = 2 seconds
        sp.Close()
        sp.Dispose()

        ''Check the Existence and Instance Run of this application and exits if found
        'If it is SQLite and it is a Terminal Server then Program cannot just exit
        'Added on 27 May 2020 for upgrade
        If CalnoRix.Utilities.CalnoRixRegReader.getDatabaseType = "SQLite" And pbolIsTS = True Then
        Else
            CheckInstanceOfApp()
        End If

        If Verify_TradeConnect_DBConfiguration() = False Then
            End

        End If

        AlterUserAccountTable()
        'Added on 9 Oct 2018 for Login Error of Date 
        AlterUserAccountTable_Oct2018()
        ' Show_Login_Form either returns True or ends the process on Cancel.
        If Show_Login_Form() = False Then
            End
        End If

        PerformCuscomUpdateTrxn() ' 17 October 2016 - update unreleased trxn to released for cuscom
        PerformAHTN2017Update() ' 1 Aug 2016 - Support 2nd Amendment to HSC shared by Custom on 14 July 2016
        CheckAndUpdateAHTN2017Status()
        ''20 Dec 2021 Add for AHTN2022 Upgrade Cutover
        PerformAHTN2022UpgradeCutover()
        CheckAndUpdateAHTN2022Status()
        PerformGSTRateUpdate()
        FillSystemConfiguration(pstrCRNumber)
        ''SQLite TradeNet start
        If CalnoRix.Utilities.CalnoRixRegReader.getDatabaseType = "SQLite" And pbolIsTS = False Then
            UpdateSystemConfigForUSBTradeNet()
        End If
        ''SQLite TradeNet End

        'Setup user access rights by enabling or disabling the treeview and its items here base on user access setting
        'Setup user access rights by hiding or showing any Buttons in this form which will call the child form executables in the project here
        If Trim(pstrUserID) <> "" Then
            Me.Visible = True
            Me.Show()
            Me.Refresh()

            'Fill desktop space without Toolstrip and Statusbar
            mfrmMe = New CalnoRix.Utilities.CalnoRixForm
            mfrmMe.TB_FillDesktop32(Me, Nothing)

            sbarPanCRNumber.Text = pstrCRNumber
            sbarPanUserID.Text = pstrUserID
            sbarPanMailboxID.Text = pstrMailboxID
            ' This shows the current date and time, which TradEConnectTimer keeps refreshing once
            ' it is enabled.
            sbarPanDateFormat.Text = System.DateTime.Now
            sbarPanGSTRate.Text = pstrGSTRate
            If CalnoRix.Utilities.CalnoRixRegReader.getDatabaseIsLocal Then
                sbarPanAppType.Text = "Stand-alone Version"
            Else
                sbarPanAppType.Text = "Network Version"
            End If

            If Len(Trim(pstrLicenceExpired)) > 0 Then
                lblRenewalInfo.Visible = True
                lblRenewalInfo.Text = "Maintenance Renewal ?"
            Else
                lblRenewalInfo.Visible = False
            End If

            Dim lstSequence As SequenceNumbers

            ' A sequence range is created only when the company has no sequence numbers yet. An
            ' empty CR number skips this step.
            If Len(sbarPanCRNumber.Text) > 0 Then
                lstSequence = New SequenceNumbers(True, sbarPanCRNumber.Text)
                If lstSequence.Count = 0 Then
                    CreateSequenceRange()
                End If
                lstSequence = Nothing
            End If

            LoadTreeView()
            _IncreaseColLenCodeMaintainence()
            _AlterItemCertificateInvoiceNumber()
            ' Load menus
            LoadMenus()
            ' Rights are applied after LoadMenus so they act on the fully loaded tree.
            ChangeTreeViewRights()
            'If it's an administrator and the configuration hasn't been done,
            'ask the user to configure it. All other users should be able to
            'continue their work without any problem
            If IsAdministrator() Then
                If IsConfigured() = True Then
                    Navigate("None")
                Else
                    ' Allow the user to set up the basic configuration if he is an
                    ' administrator: default is Mode 1 for Approval On Pickup
                    ' Modified on 3 Jan 2018 for adding Tax Code setting by Database of Config Table
                    LoadSystemConfiguration()

                    MessageBox.Show("The system will exit to effect the System Configuration. " & _
                        "Please re-login to continue using the application.", "Setup Configuration", _
                        MessageBoxButtons.OK, MessageBoxIcon.Information)
                    'Added on 16 Jan 2019 for Backup TUR
                    AppPublicVariables.mbolBackupInstance = True
                    End
                End If
            Else
                Navigate("None")
            End If
        Else
            'Added on 16 Jan 2019 for Backup TUR
            AppPublicVariables.mbolBackupInstance = True
            End
        End If

        'Added on 25 May 2020 for upgrade
        If CalnoRix.Utilities.CalnoRixRegReader.getDatabaseType = "SQLite" And pbolIsTS = True Then
            tsmItemUpdateExchangeRate.Enabled = False
            tsmItemPrinterSetup.Enabled = False
            tsmPurgeFiles.Enabled = False
            tsbHelp.Enabled = False
        Else
        End If
        ''////////////////////////////////////////////////////////////////////////////////////////////////////

        'This code is for MSTR GDR002. PLEASE REFER THE MSTR FOR MORE DETAILS ABOUT THE CHANGE.
        'This code is for handling the sku number in the header for singapore which is industry number.
        AlterHeaderTable()
        GetBackupScheduleInfo()

        'Added on 21 Aug 2019 for Clean up Temp files Process
        Startup_CleanTempFiles()

        ' The timers start only after login, configuration and menus are in place, so their
        ' handlers see a fully loaded form.
        PnlMain1.tmrRotate.Enabled = True   'Change of display instructions 
        TradEConnectTimer.Enabled = True    'Update DateTime Format in Header Toolstrip
        TradEConnectAnnouncementStartTime = Now
        UpdateNotifier.NotifierTimer = True
        tmr_TradEConnectMaintenance.Enabled = True  'TradEConnect Old Data Deletion Process

        Me.Visible = True
        PnlMain1.Visible = True
        Me.Cursor = Cursors.Default
        'Added on 29 Apr 2019 for Clean Maximize when Active
        Activate()

    End Sub

    Private Sub CheckInstanceOfApp()
        'Check on the existence and instance of application
        Dim CurrentProcess As String = Process.GetCurrentProcess.MainModule.ModuleName
        Dim CurrentProcessNameNoExt As String = Path.GetFileNameWithoutExtension(CurrentProcess)
        Dim ProcessesFound() As Process = Process.GetProcessesByName(CurrentProcessNameNoExt)

        If ProcessesFound.Length > 1 Then
            'Added on 16 Jan 2019 for Backup TUR
            AppPublicVariables.mbolBackupInstance = True
            MessageBox.Show("The program iTradeConnect is already running.", "iTradeConnect", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End
        End If
    End Sub

    Private Function Show_Login_Form() As Boolean
        'Login Form Display
        Dim frmLogin As New frmLogin
        mobjAccount = New Account
        ' ShowDialog cannot be called on a form that is already visible.
        frmLogin.Visible = False
        frmLogin.LoginAccount = mobjAccount
        frmLogin.ShowDialog()
        ' Cancel flags the backup instance and ends the process, so a cancelled login never
        ' reaches the main window.
        If frmLogin.DialogResult = System.Windows.Forms.DialogResult.Cancel Then
            'Added on 16 Jan 2019 for Backup TUR
            frmLogin = Nothing
            AppPublicVariables.mbolBackupInstance = True
            'Modified on 28 Dec 2018 for Max. 5 minutes user unable to access. Force terminate program
            End
        Else
            ' frmLogin replaces the account it was handed with the one it logged in.
            mobjAccount = frmLogin.LoginAccount
            Return True
        End If
    End Function

    Private Sub LoadTreeView()
        ' Load the menus for the company
        Dim dblMenus As XmlDataDocument

        dblMenus = New XmlDataDocument

        dblMenus.Load(mstrXMLPath & "MenuTradEConnect.xml")

        PnlTreeView1.TreeView_ImageList = LoadImageList()
        PnlTreeView1.TreeView_XPathFilter = "@id[parent::menus or parent::menuItem or parent::menuSubItem or parent::menuAnotherSubItem]"
        PnlTreeView1.TreeView_Load(dblMenus)
        ' The tree is expanded before mtvMenu is taken, because the NextVisibleNode walks in
        ' ChangeTreeViewRights only reach child nodes that are expanded.
        PnlTreeView1.TreeView_ExpandAll()


        mtvMenu = PnlTreeView1.TreeView_Object
        'remove Warehousing and Shipment Menu from the Prototype
        If mtvMenu.Nodes(0).FirstNode.Text = "Warehousing" And mtvMenu.Nodes(0).LastNode.Text = "Shipment" Then
            mtvMenu.Nodes(0).FirstNode.Remove()
            mtvMenu.Nodes(0).LastNode.Remove()
        End If
        PnlTreeView1.Cursor = Cursors.Hand
    End Sub

    Private Function LoadImageList() As ImageList
        Dim imlist As ImageList

        imlist = New ImageList

        ' Each image's index is its position in this list. Inserting or removing one shifts the
        ' index of every later image.
        imlist.Images.Add(My.Resources.home) 'Root Level Custom Points Entry
        imlist.Images.Add(My.Resources.warehouse) 'Warehousing
        imlist.Images.Add(My.Resources.pickup_order) 'Pickup Order
        imlist.Images.Add(My.Resources.warehouse_receipt) 'Warehouse Receipt
        imlist.Images.Add(My.Resources.cargo_release) 'Cargo Release
        'Imports
        imlist.Images.Add(My.Resources.declaration) 'Imports
        imlist.Images.Add(My.Resources.declaration) 'In-Payment Declaration
        imlist.Images.Add(My.Resources.declaration_item) 'Declaration Item
        imlist.Images.Add(My.Resources.declaration_item)
        imlist.Images.Add(My.Resources.declaration_item)
        imlist.Images.Add(My.Resources.declaration_item)
        imlist.Images.Add(My.Resources.declaration) 'In-Non Payment Declaration
        imlist.Images.Add(My.Resources.declaration_item)
        imlist.Images.Add(My.Resources.declaration_item)
        imlist.Images.Add(My.Resources.declaration_item)
        imlist.Images.Add(My.Resources.declaration_item)
        'Exports
        imlist.Images.Add(My.Resources.declaration) 'Exports
        imlist.Images.Add(My.Resources.declaration) 'Outwards Declaration
        imlist.Images.Add(My.Resources.declaration_item) 'Declaration Item
        imlist.Images.Add(My.Resources.declaration_item)
        imlist.Images.Add(My.Resources.declaration_item)
        imlist.Images.Add(My.Resources.declaration_item)
        imlist.Images.Add(My.Resources.declaration) 'Transhipment Declaration
        imlist.Images.Add(My.Resources.declaration_item)
        imlist.Images.Add(My.Resources.declaration_item)
        imlist.Images.Add(My.Resources.declaration_item) 'Declaration Item
        imlist.Images.Add(My.Resources.declaration_item) 'Declaration Item
        imlist.Images.Add(My.Resources.declaration)
        imlist.Images.Add(My.Resources.declaration_item) 'Declaration Item
        imlist.Images.Add(My.Resources.declaration_item) 'Declaration Item
        'Shipment
        imlist.Images.Add(My.Resources.shipment) 'Shipment
        imlist.Images.Add(My.Resources.shipment) 'Imports
        imlist.Images.Add(My.Resources.shipment) 'Exports
        imlist.Images.Add(My.Resources.shipment)
        imlist.Images.Add(My.Resources.shipment)

        Return imlist
    End Function

    Private Sub ChangeTreeViewRights()
        Dim i As Integer
        Dim strRights() As String
        Dim strAccountType As String

        ' An exception in any path ends the loop and is discarded. Rights after that point keep
        ' their normal colour and no message is shown.
        Try
            strRights = New String() {}
            i = 0

            strRights = GetRight(pstrAccountType)   'EXP0634201400001 shift to menu to central area in file menu.sql

            ' This bound matches the nine entries returned by GetRight.
            For i = 0 To 8
                ' Each right returned by GetRight is compared with a menu caption, including its &
                ' accelerator. A match greys two nodes for that permit type. Only ForeColor
                ' changes here.
                Select Case strRights(i)
                    Case "&IPTDEC/IPTPMT - In Payment Declaration/Permit"
                        ' These paths walk the tree by visible position. They only land on the
                        ' intended nodes when the tree is fully expanded and the Warehousing and
                        ' Shipment nodes have already been removed. For that reason this must run
                        ' after LoadTreeView, and any change to MenuTradEConnect.xml can shift
                        ' every path.
                        mtvMenu.TopNode.NextVisibleNode.NextVisibleNode.NextVisibleNode.NextVisibleNode.ForeColor = Color.Gray
                        mtvMenu.TopNode.NextVisibleNode.NextVisibleNode.NextVisibleNode.NextVisibleNode.NextNode.NextNode.ForeColor = Color.Gray
                    Case "I&NPDEC/INPPMT - In Non Payment Declaration/Permit"
                        mtvMenu.TopNode.NextVisibleNode.NextVisibleNode.NextVisibleNode.NextNode.NextVisibleNode.ForeColor = Color.Gray
                        mtvMenu.TopNode.NextVisibleNode.NextVisibleNode.NextVisibleNode.NextNode.NextVisibleNode.NextNode.NextNode.ForeColor = Color.Gray
                    Case "&OUTDEC/OUTPMT - Outward Declaration/Permit"
                        mtvMenu.TopNode.NextVisibleNode.NextVisibleNode.NextVisibleNode.NextNode.NextNode.NextVisibleNode.ForeColor = Color.Gray
                        mtvMenu.TopNode.NextVisibleNode.NextVisibleNode.NextVisibleNode.NextNode.NextNode.NextVisibleNode.NextNode.NextNode.ForeColor = Color.Gray
                    Case "&TNPDEC/TNPPMT - Transhipment Declaration/Permit"
                        mtvMenu.TopNode.NextVisibleNode.NextVisibleNode.NextVisibleNode.NextNode.NextNode.NextNode.NextVisibleNode.ForeColor = Color.Gray
                        mtvMenu.TopNode.NextVisibleNode.NextVisibleNode.NextVisibleNode.NextNode.NextNode.NextNode.NextVisibleNode.NextNode.NextNode.ForeColor = Color.Gray
                    Case "&IPTDEC/IPTUPD - In Payment Declaration/ Update Permit"
                        mtvMenu.TopNode.NextVisibleNode.NextVisibleNode.NextVisibleNode.NextVisibleNode.NextNode.ForeColor = Color.Gray
                        mtvMenu.TopNode.NextVisibleNode.NextVisibleNode.NextVisibleNode.NextVisibleNode.NextNode.NextNode.NextNode.ForeColor = Color.Gray
                    Case "I&NPDEC/INPUPD - In Non Payment Declaration/ Update Permit"
                        mtvMenu.TopNode.NextVisibleNode.NextVisibleNode.NextVisibleNode.NextNode.NextVisibleNode.NextNode.ForeColor = Color.Gray
                        mtvMenu.TopNode.NextVisibleNode.NextVisibleNode.NextVisibleNode.NextNode.NextVisibleNode.NextNode.NextNode.NextNode.ForeColor = Color.Gray
                    Case "&OUTDEC/OUTUPD - Outward Declaration/ Update Permit"
                        mtvMenu.TopNode.NextVisibleNode.NextVisibleNode.NextVisibleNode.NextNode.NextNode.NextVisibleNode.NextNode.ForeColor = Color.Gray
                        mtvMenu.TopNode.NextVisibleNode.NextVisibleNode.NextVisibleNode.NextNode.NextNode.NextVisibleNode.NextNode.NextNode.NextNode.ForeColor = Color.Gray
                    Case "&TNPDEC/TNPUPD - Transhipment Declaration/ Update Permit"
                        mtvMenu.TopNode.NextVisibleNode.NextVisibleNode.NextVisibleNode.NextNode.NextNode.NextNode.NextVisibleNode.NextNode.ForeColor = Color.Gray
                        mtvMenu.TopNode.NextVisibleNode.NextVisibleNode.NextVisibleNode.NextNode.NextNode.NextNode.NextVisibleNode.NextNode.NextVisibleNode.NextNode.ForeColor = Color.Gray
                    Case "&COODEC/COODCI - Stand-alone Certificate Of Origin Declaration/Permit"
                        mtvMenu.TopNode.NextVisibleNode.NextVisibleNode.LastNode.NextVisibleNode.ForeColor = Color.Gray
                        mtvMenu.TopNode.NextVisibleNode.NextVisibleNode.LastNode.NextVisibleNode.NextNode.ForeColor = Color.Gray
                End Select
            Next

        Catch ex As Exception

        End Try
    End Sub

    Function GetRight(ByVal strAccountType As String) As String()
        Dim intCounter As Integer
        Dim intBaseID As Integer
        Dim intID As Integer

        ' The nine offsets here, the nine entries of strRights and the loops 0 To 8 in this
        ' function and in ChangeTreeViewRights must stay the same length. If one grows without the
        ' others, the extra offsets are never read or the index runs past the array.
        Dim strRightID() As String = New String() {28, 29, 30, 31, 34, 35, 36, 37, 38}
        Dim strRights() As String = New String() {0, 0, 0, 0, 0, 0, 0, 0, 0}

        mobjDc = New MenuDC
        ' Bases are spaced at least 200 apart, so the largest offset, 38, never reaches the next
        ' account type's block.
        Select Case strAccountType
            Case "Admin" : intBaseID = 1
            Case "SPV1" : intBaseID = 400
            Case "GEN1" : intBaseID = 200
            Case "GEN2" : intBaseID = 600
            Case "GEN3" : intBaseID = 800
            Case "GEN4" : intBaseID = 1000
            Case "GEN5" : intBaseID = 1200
            Case "GEN6" : intBaseID = 1400
            Case "GEN7" : intBaseID = 1600
            Case "GEN8" : intBaseID = 1800
            Case "GEN9" : intBaseID = 2000
            Case "GEN10" : intBaseID = 2200
            Case "GEN11" : intBaseID = 2400
            Case "GEN12" : intBaseID = 2600
            Case "GEN13" : intBaseID = 2800
            Case "GEN14" : intBaseID = 3000
            Case "GEN15" : intBaseID = 3200
            Case "GEN16" : intBaseID = 3400
            Case "GEN17" : intBaseID = 3600
            Case "GEN18" : intBaseID = 3800
            Case "GEN19" : intBaseID = 4000
            Case "GEN20" : intBaseID = 4200
            Case "GEN21" : intBaseID = 4600 'Added to support Permit Department - Enquiry
        End Select

        intCounter = 0
        Do
            ' Rights are looked up by base plus offset. For example, GEN2 uses 600 + 28 = 628 up
            ' to 600 + 38 = 638, and Admin uses 29 to 39. An account type not listed leaves
            ' intBaseID at 0, so the raw offsets 28 to 38 are looked up.
            intID = intBaseID + strRightID(intCounter)
            strRights(intCounter) = mobjDc.GetRightByID(intID)
            intCounter = intCounter + 1
        Loop Until intCounter > 8
        Return strRights
    End Function

End Class
