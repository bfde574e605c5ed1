Imports System.Reflection
Imports System.Windows.Forms
Imports CalnoRix.Utilities
Imports TradEConnectDC

''' <summary>frmMain's start-up upgrades (frmMain.13 to 17) on an older SQLite database, in a folder of their own.</summary>
<Collection("Forms")>
Public Class StartUpUpgradeTests
    <Fact>
    Public Sub UpgradesAddTheirColumnsLoadAndCutOverToAHTN2022AndLeaveTheirMarkers()
        Dim strDir As String = Path.Combine(Path.GetTempPath(), "tecupgrade" & Guid.NewGuid().ToString("N"))
        Dim strSystem As String = Path.Combine(strDir, "System") & Path.DirectorySeparatorChar
        Dim strConfig As String = Path.Combine(strDir, "TradEConnect.exe.config")
        Dim strDefaultConfig As String = CalnoRixRegReader.ConfigFile
        Directory.CreateDirectory(strSystem)
        Directory.CreateDirectory(Path.Combine(strDir, "Database"))
        File.WriteAllText(strConfig, File.ReadAllText(strDefaultConfig).Replace("""System\""", """" & strSystem & """").Replace("""Database\""", """" & strDir & "/Database/"""))
        File.Copy(CodeUpdatesTests.DataFile("AllCuscomCodes_AHTN2022.xls"), Path.Combine(strDir, "Database", "AllCuscomCodes_AHTN2022.xls"))
        CalnoRixRegReader.ConfigFile = strConfig
        Try
            DBHelper.EnsureDatabase()
            ' An older database: the account and header columns are not there yet.
            For Each strColumn As String In {"User_Login_Status", "User_Last_Login_DateTime", "User_Last_Login_HostName", "User_Last_Login_HostIP", "User_Last_Logout_DateTime"}
                DBHelper.ExecuteNonQuery("ALTER TABLE ttec_account DROP COLUMN " & strColumn)
            Next
            DBHelper.ExecuteNonQuery("ALTER TABLE ttec_ted_header DROP COLUMN Duty_Exemption_Indicator")
            DBHelper.ExecuteNonQuery("INSERT INTO ttec_configuration_code (Company_CR_Number, GST_Rate) VALUES ('UPGRADE1', '7')")

            Using frm As New frmMain, tmrAnswer As New Timer With {.Interval = 200}
                AddHandler tmrAnswer.Tick, Sub() Application.OpenForms.Cast(Of Form).Where(Function(frmOpen) frmOpen.Modal).ToList().ForEach(Sub(frmOpen) frmOpen.Close())
                tmrAnswer.Start()
                For Each strMethod As String In {"AlterUserAccountTable", "AlterUserAccountTable_Oct2018", "PerformAHTN2022UpgradeCutover", "CheckAndUpdateAHTN2022Status", "PerformGSTRateUpdate", "AlterHeaderTable"}
                    GetType(frmMain).GetMethod(strMethod, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, Nothing)
                Next
                Dim lblAHTN As ToolStripItem = CType(GetType(frmMain).GetField("_sbarPanAHTN", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm), ToolStripItem)
                Assert.Equal("AHTN2022", lblAHTN.Text)
            End Using

            For Each strMarker As String In {"AlterUserAccountTable4.1.txt", "AlterUserAccountTable_Oct2018.txt", "AlterHeaderTable4.1.txt", "AHTN2022CreateTables.txt", _
                                             "AHTN2022HSCodeUpdate.txt", "AHTN2022CASCProductCodeUpdate.txt", "AHTN2022BigBangCutOver.txt", "GSTRateUpdateTo9Percent.txt"}
                Assert.True(File.Exists(strSystem & strMarker), strMarker)
            Next
            Assert.Equal(0, CInt(DBHelper.GetDataTable("SELECT User_Login_Status, User_Last_Login_DateTime, User_Last_Login_HostName, User_Last_Login_HostIP, User_Last_Logout_DateTime FROM ttec_account WHERE User_ID = 'ADMIN'").Rows(0)(0)))
            DBHelper.GetDataTable("SELECT Duty_Exemption_Indicator FROM ttec_ted_header")
            Assert.Equal("9", DBHelper.ExecuteScalar("SELECT GST_Rate FROM ttec_configuration_code WHERE Company_CR_Number = 'UPGRADE1'"))

            ' The sheets' rows are now the live HS and CASC codes, dates readable as dates; the old tables are kept.
            Dim dtSheet As DataTable = Nothing
            fn_DirectFetchExcelFile(CodeUpdatesTests.DataFile("AllCuscomCodes_AHTN2022.xls"), "ttec_harmonise_system_code", dtSheet)
            Dim dtLive As DataTable = DBHelper.GetDataTable("SELECT Inhouse_Short_Code, EffectiveDate FROM ttec_harmonise_system_code ORDER BY Inhouse_Short_Code")
            Assert.Equal(dtSheet.Rows.Count, dtLive.Rows.Count)
            Assert.Equal(dtSheet.Rows(0)("EffectiveDate"), dtLive.Rows(0)("EffectiveDate"))
            fn_DirectFetchExcelFile(CodeUpdatesTests.DataFile("AllCuscomCodes_AHTN2022.xls"), "ttec_casc_product_code_link_hs", dtSheet)
            Assert.Equal(CLng(dtSheet.Rows.Count), DBHelper.ExecuteScalar("SELECT COUNT(*) FROM ttec_casc_product_code_link_hs"))
            DBHelper.GetDataTable("SELECT * FROM ttec_harmonise_system_code_ahtn2017")
        Finally
            CalnoRixRegReader.ConfigFile = strDefaultConfig
        End Try
    End Sub
End Class
