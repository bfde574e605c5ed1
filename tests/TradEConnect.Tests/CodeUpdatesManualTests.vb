Imports System.ComponentModel
Imports System.Reflection
Imports System.Windows.Forms
Imports CalnoRix.Utilities
Imports TradEConnectDC

''' <summary>Manual code updates: one sheet per code table, with an ADD, an UPD and a DEL row (keys numbered 1, 2, 3).</summary>
<Collection("Forms")>
Public Class CodeUpdatesManualTests
    Friend Shared Function KeyWhere(ByVal strKeyColumns As String) As String
        Dim strParts As New List(Of String)
        For Each strColumn As String In strKeyColumns.Split(","c)
            strParts.Add(strColumn & " = @p" & strParts.Count)
        Next
        Return " WHERE " & String.Join(" AND ", strParts)
    End Function

    Private Shared Function Keys(ByVal strKeyFormat As String, ByVal intRow As Integer) As Object()
        Return String.Format(strKeyFormat, intRow).Split(","c)
    End Function

    ''' <summary>Picks the sheet as the Manual mode does (verify, then the update worker's run).</summary>
    Friend Shared Sub RunManualUpdate(ByVal strFile As String)
        Using frm As New frmCodeUpdates
            Dim objType As Type = GetType(frmCodeUpdates)
            Assert.True(CBool(objType.GetMethod("fn_VerifyExcelDataFile", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, New Object() {strFile})))
            objType.GetField("mstrImportFilePath", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(frm, strFile)
            objType.GetMethod("UpdateWorker_DoWork", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, New Object() {Nothing, New DoWorkEventArgs(Nothing)})
        End Using
    End Sub

    <Theory>
    <InlineData("codes/CountryPortCode.xls", "ttec_country_code", "Country_Code", "Q{0}", "Country_Name", "Qland")>
    <InlineData("PortCode.xls", "ttec_international_port_code", "Port_Code", "QQP0{0}", "Port_Name", "Q port")>
    <InlineData("codes/AllProductCode.xls", "ttec_casc_product_code_link_hs", "Inhouse_Short_Code,CASC_Product_Code", "T900000{0},QCASC0{0}", "Description_1", "CASC item")>
    <InlineData("codes/CustomsProcedureCode.xls", "ttec_customs_procedure_code_link_hs", "Inhouse_Short_Code,AdditionalProcedureCode,CustomsProcedureCode", "T900000{0},QQ{0},Q00{0}", "Description", "Procedure")>
    <InlineData("codes/HSCode.xls", "ttec_harmonise_system_code", "Inhouse_Short_Code", "T900000{0}", "Description_1,HS_Code", "HS item")>
    <InlineData("codes/SGPlaceCode.xls", "ttec_singapore_place_code", "Inhouse_Short_Code,Place_Code", "T900000{0},QP00{0}", "Place_Description", "Place")>
    Public Sub ManualUpdateAddsChangesAndDeletesRows(ByVal strFile As String, ByVal strTable As String, ByVal strKeyColumns As String, ByVal strKeyFormat As String, ByVal strTextColumn As String, ByVal strText As String)
        DBHelper.EnsureDatabase()
        Dim strWhere As String = KeyWhere(strKeyColumns)
        For intRow As Integer = 1 To 3
            DBHelper.ExecuteNonQuery("DELETE FROM " & strTable & strWhere, Keys(strKeyFormat, intRow))
        Next
        For intRow As Integer = 2 To 3
            Dim objValues As New List(Of Object)(Keys(strKeyFormat, intRow))
            Dim strParams As New List(Of String)
            For intIndex As Integer = 0 To objValues.Count
                strParams.Add("@p" & intIndex)
            Next
            objValues.Add("old")
            If strTextColumn.Contains(",") Then
                strParams.Add("@p" & objValues.Count)
                objValues.Add("old")
            End If
            DBHelper.ExecuteNonQuery("INSERT INTO " & strTable & " (" & strKeyColumns & "," & strTextColumn & ") VALUES (" & String.Join(",", strParams) & ")", objValues.ToArray())
        Next
        strTextColumn = strTextColumn.Split(","c)(0)
        TradEConnectUC.CountryMgr.GetInstanceRefresh()
        TradEConnectUC.InternationalPortMgr.GetInstanceRefresh()
        TradEConnectUC.CASCProductLinkHSMgr.GetInstanceRefresh()
        TradEConnectUC.CustomsProcedureCodeMgr.GetInstanceRefresh()
        TradEConnectUC.HarmoniseSystemCodeMgr.GetInstanceRefresh()
        TradEConnectUC.SingaporePlaceMgr.GetInstanceRefresh()

        Dim strSheet As String = CodeUpdatesTests.DataFile(strFile)
        If strFile.StartsWith("codes/") Then
            strSheet = CodeUpdatesTests.CodesFile(strFile.Substring(6))
        End If
        RunManualUpdate(strSheet)

        Assert.Equal(strText & " ADD 1", Convert.ToString(DBHelper.ExecuteScalar("SELECT " & strTextColumn & " FROM " & strTable & strWhere, Keys(strKeyFormat, 1))).Trim)
        Assert.Equal(strText & " UPD 2", Convert.ToString(DBHelper.ExecuteScalar("SELECT " & strTextColumn & " FROM " & strTable & strWhere, Keys(strKeyFormat, 2))).Trim)
        Assert.Equal(0, CInt(DBHelper.ExecuteScalar("SELECT COUNT(*) FROM " & strTable & strWhere, Keys(strKeyFormat, 3))))
    End Sub

    ''' <summary>
    ''' A second update of the same table in one session sees the table as it is: its ADD of the row the first
    ''' update added replaces it, and its UPD and DEL find the rows saved since the managers were loaded.
    ''' </summary>
    <Fact>
    Public Sub SecondUpdateInOneSessionAppliesItsAdditionsUpdatesAndDeletes()
        DBHelper.EnsureDatabase()
        For intRow As Integer = 1 To 3
            DBHelper.ExecuteNonQuery("DELETE FROM ttec_country_code WHERE Country_Code = @p0", "Q" & intRow)
        Next
        TradEConnectUC.CountryMgr.GetInstanceRefresh()
        RunManualUpdate(CodeUpdatesTests.CodesFile("CountryPortCode.xls"))
        ' The rows the sheet updates and deletes are added in between, as the Country panel's edit form saves them.
        For intRow As Integer = 2 To 3
            Dim objCountry As New TradEConnectUC.Country
            objCountry.CountryCode = "Q" & intRow
            objCountry.CountryName = "old"
            objCountry.Save()
        Next

        RunManualUpdate(CodeUpdatesTests.CodesFile("CountryPortCode.xls"))

        Assert.Equal("Qland ADD 1", Convert.ToString(DBHelper.ExecuteScalar("SELECT Country_Name FROM ttec_country_code WHERE Country_Code = 'Q1'")).Trim)
        Assert.Equal("Qland UPD 2", Convert.ToString(DBHelper.ExecuteScalar("SELECT Country_Name FROM ttec_country_code WHERE Country_Code = 'Q2'")).Trim)
        Assert.Equal(0, CInt(DBHelper.ExecuteScalar("SELECT COUNT(*) FROM ttec_country_code WHERE Country_Code = 'Q3'")))
    End Sub

    ''' <summary>A code sheet of the stand-in web host, read as the update reads it.</summary>
    Private Shared Function SheetOf(ByVal strName As String) As DataTable
        Dim dtSheet As DataTable = Nothing
        CalnoRixExcelUtilities.fn_DirectFetchExcelFile(CodeUpdatesTests.CodesFile(strName), "Sheet 1", dtSheet)
        Return dtSheet
    End Function

    ''' <summary>Applies the sheet's rows to the named code table, as the update worker does.</summary>
    Private Shared Function PerformOperation(ByVal strTable As String, ByVal dtSheet As DataTable) As Boolean
        Using frm As New frmCodeUpdates
            Return CBool(GetType(frmCodeUpdates).GetMethod("fn_PerformExecuteOperation", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, New Object() {strTable, dtSheet}))
        End Using
    End Function

    ''' <summary>Blank date cells mean no date: the rows that carry them are applied like the others.</summary>
    <Theory>
    <InlineData("AllProductCode.xls", "CASCProductCode", "ttec_casc_product_code_link_hs", "Inhouse_Short_Code,CASC_Product_Code", "T9000001,QCASC01", "Description_1", "CASC item")>
    <InlineData("CountryPortCode.xls", "CountryCode", "ttec_country_code", "Country_Code", "Q1", "Country_Name", "Qland")>
    <InlineData("HSCode.xls", "HSCode", "ttec_harmonise_system_code", "Inhouse_Short_Code", "T9000001", "Description_1", "HS item")>
    <InlineData("SGPlaceCode.xls", "SGPlaceCode", "ttec_singapore_place_code", "Inhouse_Short_Code,Place_Code", "T9000001,QP001", "Place_Description", "Place")>
    Public Sub RowsWithBlankDatesAreApplied(ByVal strFile As String, ByVal strCodeTable As String, ByVal strTable As String, ByVal strKeyColumns As String, ByVal strKeys As String, ByVal strTextColumn As String, ByVal strText As String)
        DBHelper.EnsureDatabase()
        Dim strWhere As String = KeyWhere(strKeyColumns)
        DBHelper.ExecuteNonQuery("DELETE FROM " & strTable & strWhere, strKeys.Split(","c))
        TradEConnectUC.CountryMgr.GetInstanceRefresh()
        TradEConnectUC.CASCProductLinkHSMgr.GetInstanceRefresh()
        TradEConnectUC.HarmoniseSystemCodeMgr.GetInstanceRefresh()
        TradEConnectUC.SingaporePlaceMgr.GetInstanceRefresh()
        Dim dtSheet As DataTable = SheetOf(strFile)
        For Each objRow As DataRow In dtSheet.Rows
            For Each strDate As String In {"ReleaseDate", "PreviousReleaseDate", "EffectiveDate", "ExpiryDate"}
                objRow(strDate) = DBNull.Value
            Next
        Next

        Assert.True(PerformOperation(strCodeTable, dtSheet))

        Assert.Equal(strText & " ADD 1", Convert.ToString(DBHelper.ExecuteScalar("SELECT " & strTextColumn & " FROM " & strTable & strWhere, strKeys.Split(","c))).Trim)
    End Sub

    ''' <summary>An ADD row that cannot be applied (a blank rate) leaves the record it was to replace.</summary>
    <Fact>
    Public Sub FailedAdditionKeepsTheRecordItWouldReplace()
        DBHelper.EnsureDatabase()
        DBHelper.ExecuteNonQuery("DELETE FROM ttec_harmonise_system_code WHERE Inhouse_Short_Code = 'T9000001'")
        DBHelper.ExecuteNonQuery("INSERT INTO ttec_harmonise_system_code (Inhouse_Short_Code, HS_Code, Description_1) VALUES ('T9000001', 'old', 'old')")
        TradEConnectUC.HarmoniseSystemCodeMgr.GetInstanceRefresh()
        Dim dtSheet As DataTable = SheetOf("HSCode.xls")
        For Each objRow As DataRow In dtSheet.Rows
            If Convert.ToString(objRow("OperationCode")).Trim = "ADD" Then
                objRow("Duty_Rate_1_Full") = DBNull.Value
            End If
        Next

        Assert.False(PerformOperation("HSCode", dtSheet))

        Assert.Equal("old", Convert.ToString(DBHelper.ExecuteScalar("SELECT Description_1 FROM ttec_harmonise_system_code WHERE Inhouse_Short_Code = 'T9000001'")).Trim)
    End Sub

    ''' <summary>Runs the update worker, as Update Now does, on a sheet saved where it reads the given table's file; returns the status it ends with.</summary>
    Private Shared Function UpdateStatus(ByVal strSheet As String, ByVal strSavedAs As String, ByVal strFlag As String, ByVal strTable As String) As String
        File.Copy(CodeUpdatesTests.DataFile(strSheet), CalnoRixRegReader.getDatabaseDirectory() & strSavedAs, True)
        Using frm As New frmCodeUpdates
            frm.Show()
            GetType(frmCodeUpdates).GetField(strFlag, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(frm, strTable)
            Dim objWorker As BackgroundWorker = CType(CodeUpdatesTests.Member(frm, "_UpdateWorker"), BackgroundWorker)
            objWorker.RunWorkerAsync()
            Do While objWorker.IsBusy
                Application.DoEvents()
            Loop
            File.Delete(CalnoRixRegReader.getDatabaseDirectory() & strSavedAs)
            Return CType(CodeUpdatesTests.Member(frm, "_lblStatusinfo"), Label).Text
        End Using
    End Function

    ''' <summary>An update whose rows stop on an error (a release date that is no date), that throws (a sheet without the HS_Code it sorts on) or that a sheet it can't read cancels shows an error, not success.</summary>
    <Theory>
    <InlineData("CountryPortBadDate.xls", "CountryPortCode.xls", "mstrImportCountryCode", "CountryCode")>
    <InlineData("CountryPortBadDate.xls", "CountryPortCode.xls", "mstrImportPortCode", "PortCode")>
    <InlineData("WrongHeaders.xls", "AllHSCode.xls", "mstrImportHSCode", "HSCode")>
    <InlineData("InPayment.xml", "SGPlaceCode.xls", "mstrImportSGPlaceCode", "SGPlaceCode")>
    Public Sub FailedUpdateShowsAnError(ByVal strSheet As String, ByVal strSavedAs As String, ByVal strFlag As String, ByVal strTable As String)
        DBHelper.EnsureDatabase()
        Assert.Contains("Code Updates Error", UpdateStatus(strSheet, strSavedAs, strFlag, strTable))
    End Sub
End Class
