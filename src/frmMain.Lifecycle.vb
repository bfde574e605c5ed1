Imports System.IO
Imports CalnoRix.Utilities
Imports TradEConnectUC

' frmMain's start: the constructor that builds the form, and the members MainForm_Load and the closing call.
Partial Public Class frmMain

    Public Delegate Sub EventLogClearedEventHandler(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>Windows POINT: two 32-bit integers, x then y (GetCursorPos).</summary>
    Public Structure POINTAPI
        Public X As Integer
        Public Y As Integer
    End Structure

    ''' <summary>Where the hourly maintenance job stands.</summary>
    Private Enum TradEConnectMaintenanceState
        Idle
        Running
    End Enum

    Public Sub New()
        InitializeComponent()
        InitializeNotifier()
        mstrXMLPath = CalnoRixRegReader.getXMLDirectory
        mstrHTMLPath = CalnoRixRegReader.getHTMLDirectory
        pbolIsTS = SystemInformation.TerminalServerSession
    End Sub

    ''' <summary>Frees what the last job left behind and, on Windows, trims the working set.</summary>
    Public Sub FlushMemory()
        Try
            GC.Collect()
            GC.WaitForPendingFinalizers()
            If Environment.OSVersion.Platform = PlatformID.Win32NT Then
                SetProcessWorkingSetSize(Process.GetCurrentProcess().Handle, -1, -1)
            End If
        Catch ex As Exception
            'Do nothing
        End Try
    End Sub

    ''' <summary>
    ''' The configured database must open: a missing SQLite database is created from the shipped script first.
    ''' False ends the program.
    ''' </summary>
    Private Function Verify_TradeConnect_DBConfiguration() As Boolean
        Try
            Return TradEConnectDC.DBHelper.EnsureDatabase()
        Catch ex As Exception
            MessageBox.Show("The database could not be opened. Please check the database configuration." & vbCrLf & ex.Message, _
                "iTradeConnect", MessageBoxButtons.OK, MessageBoxIcon.Error)
            CalnoRixExceptionEvent.LogNoPrompt(ex)
            Return False
        End Try
    End Function

    ''' <summary>Logs the user out: on closing the main window and when Windows ends the session.</summary>
    Private Sub UpdateUserLoginStatus()
        Try
            If mobjAccount IsNot Nothing AndAlso Trim(pstrUserID) <> "" Then
                mobjAccount.UpdateUserLoginStatus("LoggedOut", pstrUserID, 0, pstrUserLastLoginHostName, pstrUserLastLoginHostIP, Now)
            End If
        Catch ex As Exception
            CalnoRixExceptionEvent.LogNoPrompt(ex)
        End Try
    End Sub

    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        UpdateUserLoginStatus()
    End Sub

    ''' <summary>Deletes the temporary files the program leaves in its system directory and in the user's temp folder.</summary>
    Private Sub Startup_CleanTempFiles()
        Dim strFile As String
        Try
            For Each strFile In Directory.GetFiles(CalnoRixRegReader.getSystemDirectory, "*.tmp")
                DeleteTempFile(strFile)
            Next
            For Each strFile In Directory.GetFiles(Path.GetTempPath, "TradEConnect*")
                DeleteTempFile(strFile)
            Next
        Catch ex As Exception
            CalnoRixExceptionEvent.LogNoPrompt(ex)
        End Try
    End Sub

    Private Sub DeleteTempFile(ByVal strFile As String)
        Try
            File.Delete(strFile)
        Catch ex As Exception
            'A file still in use stays for the next clean-up
        End Try
    End Sub

#Region "AHTN 2017 HS Code Upgrade"
    ''' <summary>
    ''' From the AHTN2017 cutover day on, the live HS and CASC tables hold the AHTN2017 codes: the cutover is marked
    ''' once (AHTN2017BigBangCutOver.txt), unless the AHTN2022 cutover has already replaced them.
    ''' </summary>
    Private Function PerformAHTN2017Update() As Boolean
        Try
            If Date.Now.Date.ToString("yyyy-MM-dd") >= "2017-01-01" Then
                Dim lstrFile As String = CalnoRixRegReader.getSystemDirectory() & "AHTN2017BigBangCutOver.txt"
                If Not File.Exists(lstrFile) And Not File.Exists(CalnoRixRegReader.getSystemDirectory() & "AHTN2022BigBangCutOver.txt") Then
                    File.Create(lstrFile).Close()
                    Return True
                End If
            End If
        Catch ex As Exception
            Me.Cursor = System.Windows.Forms.Cursors.Default
            System.Windows.Forms.MessageBox.Show("TradeConnect Error: " & ex.Message, "TradeConnect - AHTN 2017 Upgrade Cutover", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRixExceptionEvent.Log(ex)
            End If
            TradEConnectDC.ErrorDatabase.LogException(ex)
        End Try
        Return False
    End Function

    Private Function CheckAndUpdateAHTN2017Status() As Boolean
        Me.Cursor = System.Windows.Forms.Cursors.Default
        If Date.Now.Date.ToString("yyyy-MM-dd") >= "2017-01-01" Then
            If File.Exists(CalnoRixRegReader.getSystemDirectory() & "AHTN2017BigBangCutOver.txt") Then
                sbarPanAHTN.Text = "AHTN2017"
                sbarPanAHTN.Visible = True
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Adds the AHTN items beside "Harmonise System Code" in the main menu of every account type: before the
    ''' AHTN2022 cutover the new codes ("Harmonise System Code - New"), from the cutover (AlterAHTN2022Tables' marker)
    ''' on the replaced AHTN2017 codes. An item of the other kind is renamed to it.
    ''' </summary>
    Private Sub CreateNewAHTNHarmoniseSystemCodeMenu()
        Dim strCaption As String = "Harmonise System Code - New", strOther As String = "Harmonise System Code - AHTN2017"
        If File.Exists(CalnoRixRegReader.getSystemDirectory() & "AHTN2022BigBangCutOver.txt") Then
            strOther = strCaption
            strCaption = "Harmonise System Code - AHTN2017"
        End If
        TradEConnectDC.DBHelper.ExecuteNonQuery("UPDATE ttec_menu SET menu_caption = @p0 WHERE menu_caption = @p1", strCaption, strOther)
        TradEConnectDC.DBHelper.ExecuteNonQuery("INSERT INTO ttec_menu (Account_Type, menu_id, menu_caption, menu_under_id, Menu_Order, menu_shortcut, enabled) " & _
            "SELECT m.Account_Type, (SELECT MAX(x.menu_id) FROM ttec_menu x WHERE x.Account_Type = m.Account_Type) + 1, @p0, m.menu_under_id, m.Menu_Order, '', m.enabled " & _
            "FROM ttec_menu m WHERE m.menu_caption = @p1 AND NOT EXISTS (SELECT 1 FROM ttec_menu y WHERE y.Account_Type = m.Account_Type AND y.menu_caption = @p0)", _
            strCaption, "Harmonise System Code")
    End Sub
#End Region
End Class
