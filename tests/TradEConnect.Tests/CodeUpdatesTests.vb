Imports System.Data
Imports System.Reflection
Imports System.Windows.Forms
Imports CalnoRix.Utilities
Imports TradEConnectDC

' Forms of several test classes must not run at once (Mono's WinForms keeps one message loop), so the classes run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Code updates from spreadsheets (frmCodeUpdates and the sheet reader frmMain calls).</summary>
<Collection("Forms")>
Public Class CodeUpdatesTests
    Friend Shared Function DataFile(ByVal strName As String) As String
        Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", strName)
    End Function

    ''' <summary>The stand-in web host's site (stubs/WebHost/site), which serves the live code update's sheets.</summary>
    Friend Shared Function SiteFolder() As String
        Return Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "stubs", "WebHost", "site"))
    End Function

    Friend Shared Function CodesFile(ByVal strName As String) As String
        Return Path.Combine(SiteFolder(), "www.codeupdates.example", "tradenet", "codes", strName)
    End Function

    Friend Shared Function Member(ByVal objForm As Object, ByVal strName As String) As Object
        Return objForm.GetType().GetField(strName, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(objForm)
    End Function

    <Fact>
    Public Sub ReadsANamedSheetAsJetDid()
        Dim dtSheet As DataTable = Nothing
        Assert.True(fn_DirectFetchExcelFile(DataFile("AllCuscomCodes_AHTN2022.xls"), "ttec_casc_product_code_link_hs", dtSheet))
        Assert.Equal(2, dtSheet.Rows.Count)
        Assert.Equal("CASC_Product_Code", dtSheet.Columns(1).ColumnName)
        Assert.Equal("QCASC21", dtSheet.Rows(0)("CASC_Product_Code"))
        Assert.IsType(Of Double)(dtSheet.Rows(0)("CASC_Product_Quantity"))
        Assert.Equal(#6/19/2022#, dtSheet.Rows(0)("EffectiveDate"))
        Assert.Equal(DBNull.Value, dtSheet.Rows(0)("Ex_Control_Departement"))
        Assert.Throws(Of ArgumentException)(Function() fn_DirectFetchExcelFile(DataFile("AllCuscomCodes_AHTN2022.xls"), "Sheet 1", dtSheet))
    End Sub

    <Fact>
    Public Sub VerifyNamesEachTableAndRefusesWrongHeaders()
        Dim objVerify As MethodInfo = GetType(frmCodeUpdates).GetMethod("fn_VerifyExcelDataFile", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim arrCases(,) As String = {{"AllProductCode.xls", "mstrImportCASCCode", "CASCProductCode"},
                                     {"CountryPortCode.xls", "mstrImportCountryCode", "CountryCode"},
                                     {"CustomsProcedureCode.xls", "mstrImportCPCCode", "CustomsProcedureCode"},
                                     {"HSCode.xls", "mstrImportHSCode", "HSCode"},
                                     {"SGPlaceCode.xls", "mstrImportSGPlaceCode", "SGPlaceCode"}}
        Using frm As New frmCodeUpdates
            For intCase As Integer = 0 To arrCases.GetUpperBound(0)
                Assert.True(CBool(objVerify.Invoke(frm, New Object() {CodesFile(arrCases(intCase, 0))})))
                Assert.Equal(arrCases(intCase, 2), Member(frm, arrCases(intCase, 1)))
            Next
            Assert.True(CBool(objVerify.Invoke(frm, New Object() {DataFile("PortCode.xls")})))
            Assert.Equal("PortCode", Member(frm, "mstrImportPortCode"))
            Assert.False(CBool(objVerify.Invoke(frm, New Object() {DataFile("WrongHeaders.xls")})))
        End Using
    End Sub

    Private Shared Sub CloseDialogs(ByVal sender As Object, ByVal e As EventArgs)
        For Each frmOpen As Form In Application.OpenForms.Cast(Of Form).ToList()
            If frmOpen.Modal Then
                frmOpen.Close()
            End If
        Next
    End Sub

    ''' <summary>
    ''' The session of the AHTN2022 cut-over (frmMain's start: the cut-over loads the AHTN2022 sheet and renames the
    ''' tables, then the menus are loaded) gets the menu as it is after the cut-over: the AHTN item beside Harmonise
    ''' System Code opens the AHTN2017 codes the cut-over kept aside.
    ''' </summary>
    <Fact>
    Public Sub CutOverSessionsHSItemOpensTheCodesAsTheyAreAfterTheCutOver()
        Dim strDir As String = Path.Combine(Path.GetTempPath(), "teccutover" & Guid.NewGuid().ToString("N")) & "/"
        Dim strDefaultConfig As String = CalnoRixRegReader.ConfigFile
        Directory.CreateDirectory(strDir & "System")
        Directory.CreateDirectory(strDir & "Database")
        File.WriteAllText(strDir & "TradEConnect.exe.config", File.ReadAllText(strDefaultConfig).Replace("""System\""", """" & strDir & "System/""").Replace("""Database\""", """" & strDir & "Database/"""))
        File.Copy(DataFile("AllCuscomCodes_AHTN2022.xls"), strDir & "Database/AllCuscomCodes_AHTN2022.xls")
        CalnoRixRegReader.ConfigFile = strDir & "TradEConnect.exe.config"
        Try
            DBHelper.EnsureDatabase()
            DBHelper.ExecuteNonQuery("INSERT INTO ttec_harmonise_system_code (Inhouse_Short_Code, HS_Code) VALUES ('T7000001', '99')")
            AppPublicVariables.pstrAccountType = "Admin"
            Using frm As New frmMain, tmrAnswer As New Timer
                tmrAnswer.Interval = 200
                AddHandler tmrAnswer.Tick, AddressOf CloseDialogs
                tmrAnswer.Start()
                GetType(frmMain).GetMethod("PerformAHTN2022UpgradeCutover", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, Nothing)
                GetType(frmMain).GetMethod("LoadMenus", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, Nothing)
                Dim mnuAHTN As MenuItem = Nothing
                For Each mnuTop As MenuItem In frm.Menu.MenuItems
                    For Each mnuItem As MenuItem In mnuTop.MenuItems
                        If mnuItem.Text.StartsWith("Harmonise System Code - ") Then
                            mnuAHTN = mnuItem
                        End If
                    Next
                Next
                mnuAHTN.PerformClick()
                Dim pnlOld As Control = CType(Member(frm, "_PnlOldHarmoniseSystemCode1"), Control)
                Assert.Equal(DockStyle.Fill, pnlOld.Dock)
                Assert.Equal("T7000001", Convert.ToString(CType(pnlOld.Controls.Find("lvList", True)(0), ListView).Items(0).Tag).Trim)
            End Using
        Finally
            CalnoRixRegReader.ConfigFile = strDefaultConfig
        End Try
    End Sub
End Class
