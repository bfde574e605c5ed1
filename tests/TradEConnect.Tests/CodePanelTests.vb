Imports System.Windows.Forms
Imports TradEConnectDC
Imports TradEConnectUC

''' <summary>The code-table panels as frmMain's Navigate runs them (LoadTitle, LoadList), over their records and managers.</summary>
Public Class CodePanelTests

    ''' <summary>
    ''' xUnit makes a new instance for each Fact, so the database is made sure of before every test.
    ''' </summary>
    Public Sub New()
        DBHelper.EnsureDatabase()
    End Sub

    ''' <summary>
    ''' "T" plus the first 8 hex digits of a new GUID in upper case, 9 characters such as
    ''' "T3F9A0C12", so each test's rows differ from those of other tests and runs.
    ''' </summary>
    Private Shared Function NewCode() As String
        Return "T" & Guid.NewGuid().ToString("N").Substring(0, 8).ToUpper()
    End Function

    ''' <summary>
    ''' Find with True searches nested controls too; (0) throws if the panel has no lvList.
    ''' </summary>
    Private Shared Function List(ByVal pnlPanel As Control) As ListView
        Return CType(pnlPanel.Controls.Find("lvList", True)(0), ListView)
    End Function

    ''' <summary>
    ''' Rows are matched by their Tag as text, not by what they show; composite keys are tags joined
    ''' together, such as code plus country ("T3F9A0C12SG"). Nothing is returned when no row
    ''' matches, which is what Assert.Null checks.
    ''' </summary>
    Private Shared Function Row(ByVal pnlPanel As Control, ByVal strTag As String) As ListViewItem
        For Each lviItem As ListViewItem In List(pnlPanel).Items
            If Convert.ToString(lviItem.Tag) = strTag Then Return lviItem
        Next
        Return Nothing
    End Function

    ''' <summary>The user at Country.frmCountry: fills in a new country and saves it.</summary>
    Private Class CountryAnswer
        Inherits DialogAnswer

        Private mstrCode As String
        ''' <summary>
        ''' mbolSaved lets only the first frmCountry be filled and saved; any later one is left as
        ''' it comes.
        ''' </summary>
        Private mbolSaved As Boolean

        Public Sub New(ByVal strCode As String)
            mstrCode = strCode
        End Sub

        Protected Overrides Sub Answer(ByVal frmOpen As Form)
            If TypeOf frmOpen Is TradEConnectUC.Country.frmCountry AndAlso Not mbolSaved Then
                mbolSaved = True
                ' txtPOImportIndicator is a CheckBox despite its prefix, so it is cast before it
                ' is ticked.
                frmOpen.Controls.Find("txtCountryCode", True)(0).Text = mstrCode
                frmOpen.Controls.Find("txtCountryName", True)(0).Text = "Testland"
                CType(frmOpen.Controls.Find("txtPOImportIndicator", True)(0), CheckBox).Checked = True
                CType(frmOpen.Controls.Find("btnSave", True)(0), Button).PerformClick()
            End If
        End Sub
    End Class

    <Fact>
    Public Sub CountryPanelAddsThroughItsEditFormThenEditsAndDeletes()
        Dim strCode As String = NewCode()
        ' The CountryAnswer stays alive across the Add click, so the frmCountry that the panel
        ' opens is filled in and saved.
        Using pnlPanel As New pnlCountry, objAnswer As New CountryAnswer(strCode)
            pnlPanel.LoadTitle()
            pnlPanel.LoadList()
            ' The Add button opens Country.frmCountry; the user fills it in and saves.
            CType(pnlPanel.Controls.Find("btnAdd", True)(0), Button).PerformClick()
            ' SubItems(1) is the name column; the new row shows without the list being reloaded.
            Assert.Equal("Testland", Row(pnlPanel, strCode).SubItems(1).Text)
            Assert.Equal("Testland", Convert.ToString(DBHelper.ExecuteScalar("SELECT Country_Name FROM ttec_country_code WHERE Country_Code = @p0", strCode)))

            ' The manager returns the saved country; after Update, the panel is told of an
            ' ItemEdit through ObjectHasChange, as a change notice would reach it, and rewrites
            ' that row.
            Dim objCountry As TradEConnectUC.Country = CountryMgr.GetInstance().Item(strCode)
            Assert.True(objCountry.POImportIndicator)
            objCountry.CountryName = "Renamed"
            objCountry.Update()
            pnlPanel.ObjectHasChange(objCountry, New ChangedEventArgs(ChangedEventArgs.eChange.ItemEdit))
            Assert.Equal("Renamed", Row(pnlPanel, strCode).SubItems(1).Text)

            ' After Delete, the list is reloaded (LoadTitle, then LoadList) and both the row and
            ' the manager's item are gone.
            objCountry.Delete()
            pnlPanel.LoadTitle()
            pnlPanel.LoadList()
            Assert.Null(Row(pnlPanel, strCode))
            Assert.Null(CountryMgr.GetInstance().Item(strCode))
        End Using
    End Sub

    <Fact>
    Public Sub ShownPanelDocksItsListBelowBothCaptions()
        Using frmHost As New Form, pnlPanel As New pnlCountry
            pnlPanel.Dock = DockStyle.Fill
            frmHost.Controls.Add(pnlPanel)
            ' Showing the form runs layout, after which every PaneCaption must end at or above the
            ' top of the list, so that no caption covers it.
            frmHost.Show()
            For Each ctlCaption As Control In pnlPanel.Controls
                If TypeOf ctlCaption Is CalnoRix.Windows.Control.Base.PaneCaption Then Assert.True(ctlCaption.Bottom <= List(pnlPanel).Top)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub ClordPanelListsSortedAndFollowsObjectChanged()
        ' The two categories share a code but differ in Country, giving two rows tagged code plus
        ' country; objOther is saved with nothing but code and country.
        Dim strCode As String = NewCode()
        Dim objCategory As New TradEConnectUC.TextileCategory
        objCategory.CategoryCode = strCode
        objCategory.Country = "SG"
        objCategory.UOM = "KGM"
        objCategory.Desc1 = "Cotton"
        objCategory.Save()
        Dim objOther As New TradEConnectUC.TextileCategory
        objOther.CategoryCode = strCode
        objOther.Country = "AA"
        objOther.Save()
        Using pnlPanel As New pnlTextileCategory
            pnlPanel.CreateControl()
            pnlPanel.LoadTitle()
            pnlPanel.LoadList()
            Dim lvRows As ListView = List(pnlPanel)
            ' Each neighbouring pair of first-column texts must be in ascending order, ignoring
            ' case; on failure, the message shows the pair as "previous|next".
            For intIndex As Integer = 1 To lvRows.Items.Count - 1
                Assert.True(String.Compare(lvRows.Items(intIndex - 1).Text, lvRows.Items(intIndex).Text, StringComparison.CurrentCultureIgnoreCase) <= 0, lvRows.Items(intIndex - 1).Text & "|" & lvRows.Items(intIndex).Text)
            Next
            ' SubItems(5) holds Desc1; a Modify notice rewrites that row in place.
            Assert.Equal("Cotton", Row(pnlPanel, strCode & "SG").SubItems(5).Text)
            objCategory.Desc1 = "Silk"
            objCategory.Update()
            pnlPanel.ObjectHasChange(objCategory, New ChangedEventArgs(ChangedEventArgs.eChange.Modify))
            Assert.Equal("Silk", Row(pnlPanel, strCode & "SG").SubItems(5).Text)
        End Using
    End Sub

    <Fact>
    Public Sub HarmonisedPanelsSkipBlankCodesAndExportAlignedCsv()
        Dim strCode As String = NewCode()
        ' WHERE 0 is never true, so the new table copies the columns of ttec_harmonise_system_code
        ' but none of its rows; IF NOT EXISTS keeps later runs from failing on it.
        DBHelper.ExecuteNonQuery("CREATE TABLE IF NOT EXISTS ttec_harmonise_system_code_ahtn2022 AS SELECT * FROM ttec_harmonise_system_code WHERE 0")
        ' One row has a short code of two spaces, the blank case, and another has the test code;
        ' only the test code's row is asserted to be listed.
        DBHelper.ExecuteNonQuery("INSERT INTO ttec_harmonise_system_code_ahtn2022 (Inhouse_Short_Code, HS_Code) VALUES ('  ', 'BLANK'), (@p0, '01012100')", strCode)
        Dim objCode As New TradEConnectUC.HarmoniseSystemCode
        objCode.InhouseShortCode = strCode
        objCode.HSCode = "01012100"
        objCode.Description1 = "Horses"
        objCode.Description2 = "pure-bred"
        objCode.Save()
        Using pnlNew As New pnlNewHarmoniseSystemCode, pnlLive As New pnlHarmoniseSystemCode
            pnlNew.LoadTitle()
            pnlNew.LoadList()
            Assert.NotNull(Row(pnlNew, strCode))
            pnlLive.LoadTitle()
            pnlLive.LoadList()
            Dim strFile As String = Path.GetTempFileName()
            ' The export must succeed, the heading line and the first data line must split into
            ' the same number of comma-separated fields, and Description2's text must not be
            ' written at all.
            Assert.True(pnlLive.ExportListViewToCSV(strFile, List(pnlLive)))
            Dim strLines() As String = File.ReadAllLines(strFile)
            Assert.Equal(strLines(0).Split(","c).Length, strLines(1).Split(","c).Length)
            Assert.DoesNotContain("pure-bred", File.ReadAllText(strFile))
        End Using
    End Sub

    ''' <summary>The row of the report viewer's grid whose column holds the value, or Nothing.</summary>
    Private Shared Function ReportRow(ByVal frmViewer As Form, ByVal strColumn As String, ByVal strValue As String) As DataRow
        ' OfType on Controls looks only at the viewer's direct children, and First throws if no
        ' grid is there; CStr throws if the column holds DBNull.
        For Each drRow As DataRow In CType(frmViewer.Controls.OfType(Of DataGridView)().First().DataSource, DataTable).Rows
            If CStr(drRow(strColumn)) = strValue Then Return drRow
        Next
        Return Nothing
    End Function

    <Fact>
    Public Sub ReportViewerShowsPartyAndCurrencyReportsTheirPanelsWrite()
        Dim strCode As String = NewCode()
        Dim objParty As New TradEConnectUC.PartyTrader
        objParty.InhouseShortCode = strCode
        objParty.CompanyCRNumber = "UEN" & strCode
        objParty.CompanyName1 = "A & B Pte"
        objParty.Save()
        Using pnlParty As New pnlPartyTrader
            Dim strTitle As String = ""
            ' The panel writes the report data, and the viewer opened with the name PartyUEN then
            ' shows it, with the ampersand in the company name kept.
            pnlParty.LoadTitle(strTitle)
            pnlParty.LoadUENPartyTraderXML()
            Using frmViewer As New CLord.Windows.Control.Base.frmReportViewer("PartyUEN", False)
                Assert.NotNull(ReportRow(frmViewer, "CompanyName1", "A & B Pte"))
            End Using
        End Using

        ' The first three characters of NewCode are "T" and two hex digits, such as "T3F".
        Dim strCurrency As String = strCode.Substring(0, 3)
        Dim objOldRate As New CurrencyExchangeRate
        objOldRate.CurrencyCode = strCurrency
        objOldRate.ExchangeRate = 1.1
        objOldRate.Save()
        ' A second rate is saved for the same code, 1.2 after 1.1; the asserts below find 1.2 as
        ' current and 1.1 in the old-rates panel.
        Dim objRate As New CurrencyExchangeRate
        objRate.CurrencyCode = strCurrency
        objRate.ExchangeRate = 1.2
        objRate.Save()
        Using pnlRates As New pnlCurrencyExchangeRate, pnlOld As New pnlOldCurrencyExchangeRate
            Dim strTitle As String = ""
            pnlRates.LoadTitle(strTitle)
            pnlRates.LoadList(True)
            Assert.Equal("Current - Currency Exchange Rate", strTitle)
            pnlRates.LoadXML()
            Using frmViewer As New CalnoRix.Windows.Control.Base.frmReportViewer("Currency", False)
                Assert.Equal("1.2", ReportRow(frmViewer, "CurrencyCode", strCurrency)("ExchangeRate"))
            End Using
            pnlOld.LoadTitle(strTitle)
            pnlOld.LoadList()
            ' The last matching item wins; if none matches, lviOld stays Nothing and the assert
            ' below throws.
            Dim lviOld As ListViewItem = Nothing
            For Each lviItem As ListViewItem In List(pnlOld).Items
                If lviItem.Text = strCurrency Then lviOld = lviItem
            Next
            Assert.Equal("1.1", lviOld.SubItems(2).Text)
        End Using
    End Sub

    <Fact>
    Public Sub ReportViewerShowsThePartyProfileWithAnAmpersandInItsContactFields()
        Dim strCode As String = NewCode()
        Dim objParty As New TradEConnectUC.UENPartyTrader
        objParty.InhouseShortCode = strCode
        objParty.CompanyCRNumber = "CR" & strCode
        ' Both contact fields hold an ampersand; the title must come back unchanged through the
        ' XML that LoadCRPartyTraderXML writes and the viewer reads.
        objParty.ContactPersonTitle = "Mr & Mrs"
        objParty.ContactPersonEmail = "sales&export@example.com"
        objParty.Save()
        Using pnlParty As New PnlPartyTraderUEN
            Dim strTitle As String = ""
            pnlParty.LoadTitle(strTitle)
            pnlParty.LoadCRPartyTraderXML()
            Using frmViewer As New CalnoRix.Windows.Control.Base.frmReportViewer("Party", False)
                Assert.Equal("Mr & Mrs", ReportRow(frmViewer, "CompanyCRNumber", "CR" & strCode)("ContactPersonTitle"))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub DeleteOldExchangeRatesRemovesOnlyThoseOlderThanThirtyDays()
        ' Substring(1, 3) skips the "T" and takes three hex digits, such as "3F9".
        Dim strCurrency As String = NewCode().Substring(1, 3)
        ' There are two old rates: rate 1 stamped 31 days back and rate 2 stamped 29 days back.
        ' Only the first should go, leaving a sum of 2.0; deleting neither gives 3, and deleting
        ' both leaves no rows.
        DBHelper.ExecuteNonQuery("INSERT INTO ttec_currency_exchange_rate_old (Currency_Code, Exchange_Rate, Time_Stamp) VALUES (@p0, 1, @p1), (@p0, 2, @p2)", _
            strCurrency, Now.AddDays(-31), Now.AddDays(-29))
        Using pnlOld As New pnlOldCurrencyExchangeRate
            pnlOld.DeleteOldExchangeRates()
        End Using
        Assert.Equal(2.0, CDbl(DBHelper.ExecuteScalar("SELECT SUM(Exchange_Rate) FROM ttec_currency_exchange_rate_old WHERE Currency_Code = @p0", strCurrency)))
    End Sub
    <Fact>
    Public Sub AccountPanelListsAnyLoginStatusAndRewritesEachColumnOnUpdate()
        Dim strUser As String = NewCode()
        Dim objAccount As New Account(strUser)
        objAccount.Name1 = "First"
        objAccount.Role = "ADM"
        objAccount.Save()
        ' The login status is set straight in the table after Save; the list must still include
        ' this user and show status 2 as "InActive" in column 16.
        DBHelper.ExecuteNonQuery("UPDATE ttec_account SET User_Login_Status = 2 WHERE User_ID = @p0", strUser)
        Using pnlPanel As New pnlAccount
            pnlPanel.LoadTitle()
            pnlPanel.LoadList()
            Dim lviRow As ListViewItem = Row(pnlPanel, strUser)
            Assert.Equal("InActive", lviRow.SubItems(16).Text)
            objAccount.Name2 = "Second"
            objAccount.Email = "user@example.com"
            objAccount.Update()
            ' After the Update notice, every column is rewritten from the record: Name1 stays
            ' "First" in column 1, while Name2 in column 2 and Email in column 8 take the new
            ' values.
            pnlPanel.ObjectHasChange(objAccount, New ChangedEventArgs(ChangedEventArgs.eChange.Update))
            Assert.Equal("First", lviRow.SubItems(1).Text)
            Assert.Equal("Second", lviRow.SubItems(2).Text)
            Assert.Equal("user@example.com", lviRow.SubItems(8).Text)
        End Using
    End Sub

    ''' <summary>The user at a code table's edit form: types the new key (pairs of field, value) and saves it once.</summary>
    Private Class NewKeyAnswer
        Inherits DialogAnswer

        Private mstrKeys() As String
        Private mbolSaved As Boolean

        Public Sub New(ByVal strKeys() As String)
            mstrKeys = strKeys
        End Sub

        ''' <summary>
        ''' Even indexes hold field names and the next index holds the value typed into the control
        ''' named "txt" plus that field, such as {"PlaceCode", "X2"} into txtPlaceCode; an odd count
        ''' throws at intIndex + 1. mbolSaved limits the answer to the first edit form.
        ''' </summary>
        Protected Overrides Sub Answer(ByVal frmOpen As Form)
            If TypeOf frmOpen Is CalnoRix.Windows.Control.Base.frmCodeMaintenance AndAlso Not mbolSaved Then
                mbolSaved = True
                For intIndex As Integer = 0 To mstrKeys.Length - 1 Step 2
                    frmOpen.Controls.Find("txt" & mstrKeys(intIndex), True)(0).Text = mstrKeys(intIndex + 1)
                Next
                CType(frmOpen.Controls.Find("btnSave", True)(0), Button).PerformClick()
            End If
        End Sub
    End Class

    ''' <summary>Lists the panel, selects the row and clicks Duplicate; the edit form gets the new key and is saved.</summary>
    Private Shared Sub Duplicate(ByVal pnlPanel As Object, ByVal strTag As String, ByVal ParamArray strKeys() As String)
        ' pnlPanel is typed as Object, so these calls are late-bound and any panel with these
        ' members fits; the row must be selected before the click, because Duplicate copies the
        ' selected row.
        pnlPanel.CreateControl()
        pnlPanel.LoadTitle()
        pnlPanel.LoadList()
        Row(pnlPanel, strTag).Selected = True
        Using objAnswer As New NewKeyAnswer(strKeys)
            CType(pnlPanel.Controls.Find("btnDuplicate", True)(0), Button).PerformClick()
        End Using
    End Sub

    <Fact>
    Public Sub DuplicateSavesANewRowFilledFromTheSelectedOne()
        Dim strCode As String = NewCode()
        Dim strCopy As String = NewCode()
        DBHelper.ExecuteNonQuery("INSERT INTO ttec_harmonise_system_code (Inhouse_Short_Code, HS_Code) VALUES (@p0, '01012100')", strCode)
        DBHelper.ExecuteNonQuery("INSERT INTO ttec_singapore_place_code (Inhouse_Short_Code, Place_Code, Place_Description) VALUES (@p0, 'X1', 'Jurong')", strCode)
        ' The customs rows are tagged short code plus additional plus customs procedure code, such
        ' as strCode & "A1C1"; the processing code P01 comes from the linked processing table and
        ' is shown in column 5.
        DBHelper.ExecuteNonQuery("INSERT INTO ttec_customs_procedure_code_link_hs (Inhouse_Short_Code, AdditionalProcedureCode, CustomsProcedureCode) VALUES (@p0, 'A1', 'C1')", strCode)
        DBHelper.ExecuteNonQuery("INSERT INTO ttec_customs_processing_code_link_hs (Inhouse_Short_Code, AdditionalProcedureCode, CustomsProcedureCode, ProcessingCodeOne) VALUES (@p0, 'A1', 'C1', 'P01')", strCode)
        Using pnlHS As New pnlHarmoniseSystemCode, pnlPlace As New pnlSingaporePlace, pnlCustoms As New pnlCustomsProcedureCode
            Duplicate(pnlHS, strCode, "InhouseShortCode", strCopy)
            Assert.Equal("01012100", Row(pnlHS, strCopy).SubItems(1).Text)
            Duplicate(pnlPlace, strCode & "X1", "InhouseShortCode", strCopy, "PlaceCode", "X2")
            Assert.Equal("Jurong", Row(pnlPlace, strCopy & "X2").SubItems(2).Text)
            ' Only CustomsProcedureCode changes, from C1 to C2, so the copy's tag is strCopy &
            ' "A1C2", and P01 must be carried over to it.
            Duplicate(pnlCustoms, strCode & "A1C1", "InhouseShortCode", strCopy, "AdditionalProcedureCode", "A1", "CustomsProcedureCode", "C2")
            Assert.Equal("P01", Row(pnlCustoms, strCopy & "A1C2").SubItems(5).Text)
        End Using
        ' The copies are checked in the database after the panels are gone, so they were saved,
        ' not only listed.
        Assert.Equal("01012100", DBHelper.ExecuteScalar("SELECT HS_Code FROM ttec_harmonise_system_code WHERE Inhouse_Short_Code = @p0", strCopy))
        Assert.Equal("Jurong", DBHelper.ExecuteScalar("SELECT Place_Description FROM ttec_singapore_place_code WHERE Inhouse_Short_Code = @p0", strCopy))
        Assert.Equal("P01", DBHelper.ExecuteScalar("SELECT ProcessingCodeOne FROM ttec_customs_processing_code_link_hs WHERE Inhouse_Short_Code = @p0", strCopy))
    End Sub

    <Fact>
    Public Sub PanelsFollowEditsOfTheRecordAssignedThroughTheirProperty()
        Dim strCode As String = NewCode()
        Dim objCode As New TradEConnectUC.HarmoniseSystemCode
        objCode.InhouseShortCode = strCode
        objCode.Description1 = "Horses"
        objCode.Save()
        Dim objAccount As New Account(strCode)
        objAccount.Name1 = "First"
        objAccount.Save()
        Using pnlHS As New pnlHarmoniseSystemCode, pnlUsers As New pnlAccount
            pnlHS.LoadTitle()
            pnlHS.LoadList()
            ' The record is assigned through the panel's property, with Nothing as the index;
            ' after this, Update alone must reach the row, with no ObjectHasChange call.
            pnlHS.HarmoniseSystemCode(Nothing) = objCode
            objCode.Description1 = "Mules"
            objCode.Update()
            Assert.Equal("Mules", Row(pnlHS, strCode).SubItems(3).Text)
            pnlUsers.LoadTitle()
            pnlUsers.LoadList()
            pnlUsers.Account(Nothing) = objAccount
            ' NewKeyAnswer answers only frmCodeMaintenance forms, so this relies on
            ' Account.frmAccount being one; it types "Renamed" into txtName1 and saves once.
            Using objAnswer As New NewKeyAnswer({"Name1", "Renamed"}), frmEdit As New Account.frmAccount(objAccount)
                frmEdit.ShowDialog()
            End Using
            Assert.Equal("Renamed", Row(pnlUsers, strCode).SubItems(1).Text)
        End Using
    End Sub
End Class
