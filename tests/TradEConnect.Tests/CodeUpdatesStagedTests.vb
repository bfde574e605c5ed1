Imports System.Reflection
Imports System.Windows.Forms
Imports TradEConnectDC

''' <summary>Staged code-table rows (*_temp) applied at the start: frmMain.PerformCuscomUpdateTrxn counts them and frmTradeNetUpdates applies them.</summary>
<Collection("Forms")>
Public Class CodeUpdatesStagedTests
    ' Table, key columns, key format ({0} = row), text column, extra columns the apply converts as numbers.
    Private Shared ReadOnly marrTables(,) As String = {
        {"ttec_country_code", "Country_Code", "R{0}", "Country_Name", ""},
        {"ttec_international_port_code", "Port_Code", "RRP0{0}", "Port_Name", ""},
        {"ttec_casc_product_code_link_hs", "Inhouse_Short_Code,CASC_Product_Code", "T800000{0},RCASC0{0}", "Description_1", "CASC_Product_Quantity"},
        {"ttec_customs_procedure_code_link_hs", "Inhouse_Short_Code,AdditionalProcedureCode,CustomsProcedureCode", "T800000{0},RR{0},R00{0}", "Description", ""},
        {"ttec_harmonise_system_code", "Inhouse_Short_Code", "T800000{0}", "Description_1", "HS_Code,Duty_Rate_1_Full,Duty_Rate_2_Excise,Duty_Rate_3,Other_Tax_Rate,Preferential_Rate"},
        {"ttec_singapore_place_code", "Inhouse_Short_Code,Place_Code", "T800000{0},RP00{0}", "Place_Description", ""}}

    ''' <summary>
    ''' Fills the table's key format with the row number and splits it on commas, giving one value
    ''' per key column in the same order; for the product link table, row 3 gives "T8000003" and
    ''' "RCASC03".
    ''' </summary>
    Private Shared Function KeyValues(ByVal intTable As Integer, ByVal intRow As Integer) As Object()
        Return String.Format(marrTables(intTable, 2), intRow).Split(","c)
    End Function

    Private Shared Function Insert(ByVal strTable As String, ByVal strColumns As List(Of String), ByVal objValues As List(Of Object)) As Integer
        Dim strParams As New List(Of String)
        For intIndex As Integer = 0 To strColumns.Count - 1
            strParams.Add("@p" & intIndex)
        Next
        Return DBHelper.ExecuteNonQuery("INSERT INTO " & strTable & " (" & String.Join(",", strColumns) & ") VALUES (" & _
            String.Join(",", strParams) & ")", objValues.ToArray())
    End Function

    ''' <summary>Ends the update dialog only when it hangs: it closes itself when its work is done.</summary>
    Private Class HungDialogEnd
        Inherits DialogAnswer

        ''' <summary>
        ''' The deadline is fixed when the guard is created, so it counts from the start of the
        ''' Using block and not from when the dialog opens.
        ''' </summary>
        Private mdteEnd As Date = Now.AddSeconds(60)

        ''' <summary>
        ''' Only a frmTradeNetUpdates still open after the deadline is disposed; any other form, or
        ''' that dialog before the deadline, is left to close itself.
        ''' </summary>
        Protected Overrides Sub Answer(ByVal frmOpen As Form)
            If TypeOf frmOpen Is frmTradeNetUpdates AndAlso Now > mdteEnd Then frmOpen.Dispose()
        End Sub
    End Class

    ''' <summary>
    ''' Each table gets four staged rows: 1 is a due ADD of a new code, 2 a due UPD and 3 a due DEL
    ''' of codes already in the live table, and 4 an ADD whose effective date is two days ahead.
    ''' </summary>
    <Fact>
    Public Sub RowsDueByTodayAreAppliedAndLeaveStagingLaterOnesWait()
        ' Index 0 of arrOperations is unused, so the row number picks its own operation directly.
        DBHelper.EnsureDatabase()
        Dim arrOperations() As String = {"", "ADD", "UPD", "DEL", "ADD"}
        For intTable As Integer = 0 To marrTables.GetUpperBound(0)
            Dim strTable As String = marrTables(intTable, 0), strKeys As String = marrTables(intTable, 1)
            For intRow As Integer = 1 To 4
                Dim objKeys() As Object = KeyValues(intTable, intRow)
                ' Rows 1–4 are removed from both the live and the _temp table first, so a rerun
                ' starts from the same state.
                DBHelper.ExecuteNonQuery("DELETE FROM " & strTable & CodeUpdatesManualTests.KeyWhere(strKeys), objKeys)
                DBHelper.ExecuteNonQuery("DELETE FROM " & strTable & "_temp" & CodeUpdatesManualTests.KeyWhere(strKeys), objKeys)
                Dim strColumns As New List(Of String)(strKeys.Split(","c))
                Dim objValues As New List(Of Object)(objKeys)
                ' Extra numeric columns all get 1, which fits any column the apply converts as a
                ' number.
                For Each strExtra As String In marrTables(intTable, 4).Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
                    strColumns.Add(strExtra)
                    objValues.Add(1)
                Next
                strColumns.Add(marrTables(intTable, 3))
                ' Only rows 2 and 3 get a live record, holding "old", so the UPD has a row to
                ' change and the DEL a row to remove; the live insert is made before the staging
                ' columns are appended, so it uses just the key, extra and text columns.
                If intRow = 2 OrElse intRow = 3 Then
                    Dim objOld As New List(Of Object)(objValues)
                    objOld.Add("old")
                    Insert(strTable, strColumns, objOld)
                End If
                ' The staged text names its operation and row, e.g. "Staged UPD 2", so each
                ' assertion shows which staged row reached the live table.
                objValues.Add("Staged " & arrOperations(intRow) & " " & intRow)
                strColumns.AddRange({"OperationCode", "ReferenceID", "ReleaseDate", "PreviousReleaseDate", "EffectiveDate", "ExpiryDate"})
                ' Rows 1–3 became effective yesterday and count as due; row 4, effective in two
                ' days, must stay in _temp.
                Dim dteEffective As Date = Today.AddDays(-1)
                If intRow = 4 Then dteEffective = Today.AddDays(2)
                objValues.AddRange({arrOperations(intRow), Guid.NewGuid().ToString("N"), Today, Today, dteEffective, #12/31/9999#})
                Insert(strTable & "_temp", strColumns, objValues)
            Next
        Next
        ' The managers are refreshed after the direct SQL writes and before the update runs.
        TradEConnectUC.CountryMgr.GetInstanceRefresh()
        TradEConnectUC.InternationalPortMgr.GetInstanceRefresh()
        TradEConnectUC.CASCProductLinkHSMgr.GetInstanceRefresh()
        TradEConnectUC.CustomsProcedureCodeMgr.GetInstanceRefresh()
        TradEConnectUC.HarmoniseSystemCodeMgr.GetInstanceRefresh()
        TradEConnectUC.SingaporePlaceMgr.GetInstanceRefresh()

        ' The guard is created with the form, so it is in place for the whole call and can end the
        ' update dialog if it hangs.
        Using frm As New frmMain, objGuard As New HungDialogEnd
            GetType(frmMain).GetMethod("PerformCuscomUpdateTrxn", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, Nothing)
        End Using

        For intTable As Integer = 0 To marrTables.GetUpperBound(0)
            Dim strTable As String = marrTables(intTable, 0), strWhere As String = CodeUpdatesManualTests.KeyWhere(marrTables(intTable, 1))
            Dim strSelect As String = "SELECT " & marrTables(intTable, 3) & " FROM " & strTable & strWhere
            Assert.Equal("Staged ADD 1", Convert.ToString(DBHelper.ExecuteScalar(strSelect, KeyValues(intTable, 1))).Trim)
            Assert.Equal("Staged UPD 2", Convert.ToString(DBHelper.ExecuteScalar(strSelect, KeyValues(intTable, 2))).Trim)
            ' ExecuteScalar returns Nothing when no row matches, so these check that row 3 was
            ' deleted and row 4 never added.
            Assert.Null(DBHelper.ExecuteScalar(strSelect, KeyValues(intTable, 3)))
            Assert.Null(DBHelper.ExecuteScalar(strSelect, KeyValues(intTable, 4)))
            ' Applied rows 1–3 must be gone from staging, while the not-yet-due row 4 is kept and
            ' then removed here by the test itself.
            For intRow As Integer = 1 To 3
                Assert.Equal(0, CInt(DBHelper.ExecuteScalar("SELECT COUNT(*) FROM " & strTable & "_temp" & strWhere, KeyValues(intTable, intRow))))
            Next
            Assert.Equal(1, CInt(DBHelper.ExecuteScalar("SELECT COUNT(*) FROM " & strTable & "_temp" & strWhere, KeyValues(intTable, 4))))
            DBHelper.ExecuteNonQuery("DELETE FROM " & strTable & "_temp" & strWhere, KeyValues(intTable, 4))
        Next
    End Sub

    ''' <summary>
    ''' Two ADD rows for the same code "RL" are staged: the due one has no release dates and no
    ''' expiry, and the other is effective in two days.
    ''' </summary>
    <Fact>
    Public Sub DueRowWithoutDatesIsAppliedAndALaterOneForTheSameCodeWaits()
        DBHelper.EnsureDatabase()
        ' Country and international port: table, code column, name column.
        Dim arrTables(,) As String = {{"ttec_country_code", "Country_Code", "Country_Name"}, {"ttec_international_port_code", "Port_Code", "Port_Name"}}
        For intTable As Integer = 0 To arrTables.GetUpperBound(0)
            DBHelper.ExecuteNonQuery("DELETE FROM " & arrTables(intTable, 0) & " WHERE " & arrTables(intTable, 1) & " = @p0", "RL")
            DBHelper.ExecuteNonQuery("DELETE FROM " & arrTables(intTable, 0) & "_temp WHERE " & arrTables(intTable, 1) & " = @p0", "RL")
            Dim strColumns As New List(Of String)({arrTables(intTable, 1), arrTables(intTable, 2), "OperationCode", "ReferenceID", "EffectiveDate", "ExpiryDate"})
            ' Passing Nothing leaves ExpiryDate without a value, so the due row is applied without
            ' any of the four dates.
            Insert(arrTables(intTable, 0) & "_temp", strColumns, New List(Of Object)({"RL", "Staged now", "ADD", "RL1", Today.AddDays(-1), Nothing}))
            Insert(arrTables(intTable, 0) & "_temp", strColumns, New List(Of Object)({"RL", "Staged later", "ADD", "RL2", Today.AddDays(2), #12/31/9999#}))
        Next
        TradEConnectUC.CountryMgr.GetInstanceRefresh()
        TradEConnectUC.InternationalPortMgr.GetInstanceRefresh()

        Using frm As New frmMain, objGuard As New HungDialogEnd
            GetType(frmMain).GetMethod("PerformCuscomUpdateTrxn", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, Nothing)
        End Using

        ' The live table must hold the due row's name while the later row for the same code stays
        ' in _temp; only the _temp row is cleaned up, and the live "RL" row is removed at the
        ' start of the next run.
        For intTable As Integer = 0 To arrTables.GetUpperBound(0)
            Dim strWhere As String = " WHERE " & arrTables(intTable, 1) & " = @p0"
            Assert.Equal("Staged now", Convert.ToString(DBHelper.ExecuteScalar("SELECT " & arrTables(intTable, 2) & " FROM " & arrTables(intTable, 0) & strWhere, "RL")).Trim)
            Assert.Equal("Staged later", Convert.ToString(DBHelper.ExecuteScalar("SELECT " & arrTables(intTable, 2) & " FROM " & arrTables(intTable, 0) & "_temp" & strWhere, "RL")).Trim)
            DBHelper.ExecuteNonQuery("DELETE FROM " & arrTables(intTable, 0) & "_temp" & strWhere, "RL")
        Next
    End Sub

    ''' <summary>
    ''' Expiry is compared against today: RX expired yesterday and RY expires in 30 days, so
    ''' PerformDeleteExpiredCode must remove only RX.
    ''' </summary>
    <Fact>
    Public Sub ExpiredCodesAreDeletedAndCurrentOnesKept()
        DBHelper.EnsureDatabase()
        DBHelper.ExecuteNonQuery("DELETE FROM ttec_country_code WHERE Country_Code IN (@p0, @p1)", "RX", "RY")
        ' Parameters bind by position: @p0 = "RX", @p1 = "RY", @p2 = yesterday and @p3 = thirty
        ' days ahead.
        DBHelper.ExecuteNonQuery("INSERT INTO ttec_country_code (Country_Code, Country_Name, ExpiryDate) VALUES (@p0, 'Expired', @p2), (@p1, 'Current', @p3)", _
            "RX", "RY", Today.AddDays(-1), Today.AddDays(30))

        Using frm As New frmTradeNetUpdates
            GetType(frmTradeNetUpdates).GetMethod("PerformDeleteExpiredCode", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, Nothing)
        End Using

        Assert.Null(DBHelper.ExecuteScalar("SELECT Country_Name FROM ttec_country_code WHERE Country_Code = @p0", "RX"))
        Assert.Equal("Current", DBHelper.ExecuteScalar("SELECT Country_Name FROM ttec_country_code WHERE Country_Code = @p0", "RY"))
        ' RY survives the delete, so the test removes it itself to leave the table as it found it.
        DBHelper.ExecuteNonQuery("DELETE FROM ttec_country_code WHERE Country_Code = @p0", "RY")
    End Sub
End Class
