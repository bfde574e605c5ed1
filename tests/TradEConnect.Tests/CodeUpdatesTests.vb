Imports System.Data
Imports System.Reflection

' Forms of several test classes must not run at once (Mono's WinForms keeps one message loop), so the classes run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Code updates from spreadsheets (frmCodeUpdates and the sheet reader frmMain calls).</summary>
<Collection("Forms")>
Public Class CodeUpdatesTests
    Friend Shared Function DataFile(ByVal strName As String) As String
        Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", strName)
    End Function

    Friend Shared Function CodesFile(ByVal strName As String) As String
        Return DataFile(Path.Combine("www.codeupdates.example", "tradenet", "codes", strName))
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
End Class
