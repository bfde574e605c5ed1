Imports System.Reflection
Imports System.Windows.Forms
Imports CalnoRix.Utilities
Imports TradEConnectDC

''' <summary>frmMain's start-up upgrades (frmMain.LiveUpdates, DatabaseUpgrades, CUSCOMAndAHTN2022, AHTN2022Import and AHTN2022Tables) on an older SQLite database, in a folder of their own.</summary>
<Collection("Forms")>
Public Class StartUpUpgradeTests
    <Fact>
    Public Sub UpgradesAddTheirColumnsLoadAndCutOverToAHTN2022AndLeaveTheirMarkers()
        ' A unique temp folder per run, so markers and the copied sheet never meet another run's
        ' files.
        Dim strDir As String = Path.Combine(Path.GetTempPath(), "tecupgrade" & Guid.NewGuid().ToString("N"))
        Dim strSystem As String = Path.Combine(strDir, "System") & Path.DirectorySeparatorChar
        ' The program's settings beside it point its System and Database folders there for this test.
        Dim strConfig As String = Path.Combine(CalnoRixRegReader.ProgramDirectory(), "TradEConnect.exe.config")
        Dim strSettings As String = File.ReadAllText(strConfig)
        Directory.CreateDirectory(strSystem)
        Directory.CreateDirectory(Path.Combine(strDir, "Database"))
        File.Copy(CodeUpdatesTests.DataFile("AllCuscomCodes_AHTN2022.xls"), Path.Combine(strDir, "Database", "AllCuscomCodes_AHTN2022.xls"))
        ' Points the config's quoted System and Database values at the temp folder. Finally
        ' restores the original text whatever happens.
        File.WriteAllText(strConfig, strSettings.Replace("""System\""", """" & strSystem & """").Replace("""Database\""", """" & strDir & "/Database/"""))
        Try
            DBHelper.EnsureDatabase()
            ' An older database: the account and header columns are not there yet.
            For Each strColumn As String In {"User_Login_Status", "User_Last_Login_DateTime", "User_Last_Login_HostName", "User_Last_Login_HostIP", "User_Last_Logout_DateTime"}
                ' Drops the columns the account upgrades add, so the upgrade has work to do.
                DBHelper.ExecuteNonQuery("ALTER TABLE ttec_account DROP COLUMN " & strColumn)
            Next
            DBHelper.ExecuteNonQuery("ALTER TABLE ttec_ted_header DROP COLUMN Duty_Exemption_Indicator")
            ' A company at GST rate 7, expected at 9 after PerformGSTRateUpdate.
            DBHelper.ExecuteNonQuery("INSERT INTO ttec_configuration_code (Company_CR_Number, GST_Rate) VALUES ('UPGRADE1', '7')")
            ' A pre-cut-over HS row, which should end up in the kept-aside AHTN2017 table.
            DBHelper.ExecuteNonQuery("INSERT INTO ttec_harmonise_system_code (Inhouse_Short_Code, HS_Code) VALUES ('T7000001', '99')")

            ' DialogAnswer closes any message the upgrades show.
            Using frm As New frmMain, objAnswer As New DialogAnswer
                For Each strMethod As String In {"AlterUserAccountTable", "AlterUserAccountTable_Oct2018", "PerformAHTN2022UpgradeCutover", "CheckAndUpdateAHTN2022Status", "PerformGSTRateUpdate", "AlterHeaderTable"}
                    ' Each upgrade runs through reflection, in the order listed.
                    GetType(frmMain).GetMethod(strMethod, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, Nothing)
                Next
                Dim lblAHTN As ToolStripItem = CType(GetType(frmMain).GetField("_sbarPanAHTN", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm), ToolStripItem)
                Assert.Equal("AHTN2022", lblAHTN.Text)
                ' The cut-over session's menu: the HS item beside Harmonise System Code opens the AHTN2017 codes kept aside.
                AppPublicVariables.pstrAccountType = "Admin"
                GetType(frmMain).GetMethod("LoadMenus", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, Nothing)
                For Each mnuTop As MenuItem In frm.Menu.MenuItems
                    For Each mnuItem As MenuItem In mnuTop.MenuItems
                        ' Clicks each second-level item whose caption starts with "Harmonise
                        ' System Code - ".
                        If mnuItem.Text.StartsWith("Harmonise System Code - ") Then mnuItem.PerformClick()
                    Next
                Next
                Dim pnlOld As Control = CType(CodeUpdatesTests.Member(frm, "_PnlOldHarmoniseSystemCode1"), Control)
                Assert.Equal(DockStyle.Fill, pnlOld.Dock)
                ' The first list item's trimmed Tag is the seeded code, so the panel reads the
                ' kept-aside table.
                Assert.Equal("T7000001", Convert.ToString(CType(pnlOld.Controls.Find("lvList", True)(0), ListView).Items(0).Tag).Trim)
            End Using

            For Each strMarker As String In {"AlterUserAccountTable4.1.txt", "AlterUserAccountTable_Oct2018.txt", "AlterHeaderTable4.1.txt", "AHTN2022CreateTables.txt", _
                                             "AHTN2022HSCodeUpdate.txt", "AHTN2022CASCProductCodeUpdate.txt", "AHTN2022BigBangCutOver.txt", "GSTRateUpdateTo9Percent.txt"}
                ' Every upgrade leaves a marker file in the System folder. The assert message
                ' names any that is missing.
                Assert.True(File.Exists(strSystem & strMarker), strMarker)
            Next
            ' Selecting all five re-added columns proves they exist; ADMIN's login status reads 0.
            Assert.Equal(0, CInt(DBHelper.GetDataTable("SELECT User_Login_Status, User_Last_Login_DateTime, User_Last_Login_HostName, User_Last_Login_HostIP, User_Last_Logout_DateTime FROM ttec_account WHERE User_ID = 'ADMIN'").Rows(0)(0)))
            ' Throws unless the header column was re-added.
            DBHelper.GetDataTable("SELECT Duty_Exemption_Indicator FROM ttec_ted_header")
            Assert.Equal("9", DBHelper.ExecuteScalar("SELECT GST_Rate FROM ttec_configuration_code WHERE Company_CR_Number = 'UPGRADE1'"))

            ' The sheet's two HS and two CASC rows are now the live codes, dates readable as dates; the old tables are kept.
            Dim dtLive As DataTable = DBHelper.GetDataTable("SELECT Inhouse_Short_Code, EffectiveDate FROM ttec_harmonise_system_code ORDER BY Inhouse_Short_Code")
            ' The live table holds only the sheet's two rows, without T7000001. The first sorted
            ' code, T9220001, is effective 19 June 2022.
            Assert.Equal(2, dtLive.Rows.Count)
            Assert.Equal("T9220001", dtLive.Rows(0)("Inhouse_Short_Code"))
            Assert.Equal(#6/19/2022#, dtLive.Rows(0)("EffectiveDate"))
            ' SQLite returns COUNT as a Long, hence 2L.
            Assert.Equal(2L, DBHelper.ExecuteScalar("SELECT COUNT(*) FROM ttec_casc_product_code_link_hs"))
            ' Throws unless the AHTN2017 table was kept.
            DBHelper.GetDataTable("SELECT * FROM ttec_harmonise_system_code_ahtn2017")
        Finally
            File.WriteAllText(strConfig, strSettings)
        End Try
    End Sub

    <Fact>
    Public Sub CutOverWithATableMissingSwitchesNoTableAndLeavesNoMarker()
        ' A separate temp folder; no Database folder or sheet is prepared for this test.
        Dim strDir As String = Path.Combine(Path.GetTempPath(), "tecupgrade" & Guid.NewGuid().ToString("N"))
        Dim strSystem As String = Path.Combine(strDir, "System") & Path.DirectorySeparatorChar
        Dim strConfig As String = Path.Combine(CalnoRixRegReader.ProgramDirectory(), "TradEConnect.exe.config")
        Dim strSettings As String = File.ReadAllText(strConfig)
        Directory.CreateDirectory(strSystem)
        File.WriteAllText(strConfig, strSettings.Replace("""System\""", """" & strSystem & """").Replace("""Database\""", """" & strDir & "/Database/"""))
        Try
            DBHelper.EnsureDatabase()
            DBHelper.ExecuteNonQuery("INSERT INTO ttec_harmonise_system_code (Inhouse_Short_Code, HS_Code) VALUES ('T7000001', '99')")
            ' The AHTN2022 HS table is there but the CASC one is missing, so the last rename fails.
            DBHelper.ExecuteNonQuery("CREATE TABLE ttec_harmonise_system_code_ahtn2022 AS SELECT * FROM ttec_harmonise_system_code WHERE 0")
            Using frm As New frmMain
                ' AlterAHTN2022Tables reports False when a rename fails.
                Assert.False(CBool(GetType(frmMain).GetMethod("AlterAHTN2022Tables", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, Nothing)))
            End Using
            Assert.False(File.Exists(strSystem & "AHTN2022BigBangCutOver.txt"))
            ' The live table still holds its original row, so the HS table was not swapped even
            ' though its AHTN2022 table existed.
            Assert.Equal("T7000001", DBHelper.ExecuteScalar("SELECT Inhouse_Short_Code FROM ttec_harmonise_system_code"))
        Finally
            File.WriteAllText(strConfig, strSettings)
        End Try
    End Sub
End Class
