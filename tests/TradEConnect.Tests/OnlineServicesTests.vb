Imports System.Net
Imports System.Reflection
Imports CalnoRix.Utilities
Imports TradEConnectDC

''' <summary>
''' frmMain's online jobs (live-update check, announcements, MAS exchange rates) and the CCN export. The vendor host is
''' answered from a local file: a WebRequest creator registered for its prefix hands out file requests.
''' </summary>
Public Class OnlineServicesTests

    ''' <summary>
    ''' Each request under the registered vendor prefix is mapped to a file request under Folder.
    ''' WebRequest.Create on a vendor URL therefore returns a file request, and the online jobs read
    ''' whatever the test wrote there.
    ''' </summary>
    Private Class LocalVendorHost
        Implements IWebRequestCreate
        ''' <summary>
        ''' One folder per run, made unique by the GUID, so served files left by earlier runs are
        ''' never read. Being Shared, it is the same folder for every test in the class.
        ''' </summary>
        Public Shared Folder As String = Path.Combine(Path.GetTempPath(), "vendorhost-" & Guid.NewGuid().ToString("N"))
        Public Function Create(ByVal uri As Uri) As WebRequest Implements IWebRequestCreate.Create
            Return WebRequest.Create(New Uri(Path.Combine(Folder, uri.AbsolutePath.TrimStart("/"c))))
        End Function
    End Class

    ''' <summary>
    ''' A Shared ReadOnly initializer runs once, before the class's first use, so the prefix is
    ''' registered before any test here makes a request. RegisterPrefix returns False when the
    ''' prefix is already registered; the flag is kept only to trigger the call.
    ''' </summary>
    Private Shared ReadOnly mobjRegister As Boolean = WebRequest.RegisterPrefix("http://www.vendor.example/", New LocalVendorHost)

    Public Sub New()
        ' Every test instance makes sure the database exists before building a frmMain, since
        ' several tests read or write its tables.
        DBHelper.EnsureDatabase()
    End Sub

    ''' <summary>
    ''' Calls a private instance method of frmMain by name and returns its result boxed as Object,
    ''' which the asserts compare directly. An unknown name leaves GetMethod with Nothing, so Invoke
    ''' fails at once; an exception inside the method arrives wrapped in TargetInvocationException.
    ''' </summary>
    Private Shared Function CallMain(ByVal frm As frmMain, ByVal strMethod As String, ByVal ParamArray args() As Object) As Object
        Return GetType(frmMain).GetMethod(strMethod, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, args)
    End Function

    ''' <summary>
    ''' Returns the FieldInfo rather than the value, so one test can both read a private flag and
    ''' reset it on the same form.
    ''' </summary>
    Private Shared Function Field(ByVal frm As frmMain, ByVal strField As String) As FieldInfo
        Return GetType(frmMain).GetField(strField, BindingFlags.NonPublic Or BindingFlags.Instance)
    End Function

    <Fact>
    Public Sub LiveUpdateComparesVersionsPartByPartAsNumbers()
        ' The served copy sits in the vendor folder at the path the update check asks for. The
        ' local copy is ver.dat in the system directory.
        Dim strServed As String = Path.Combine(LocalVendorHost.Folder, "tradenet", "update", "ver.dat")
        Dim strLocal As String = CalnoRixRegReader.getSystemDirectory() & "ver.dat"
        Directory.CreateDirectory(Path.GetDirectoryName(strServed))
        Directory.CreateDirectory(CalnoRixRegReader.getSystemDirectory())
        Using frm As New frmMain
            ' Local 4.1.9 against served 4.1.10, Customs equal. Compared part by part as numbers,
            ' 10 > 9, so an update is reported and 4.1.10 is recorded. Compared as text, "4.1.10"
            ' would sort before "4.1.9".
            File.WriteAllText(strLocal, "TradeNet 4.1.9" & vbCrLf & "Customs 2024.1" & vbCrLf)
            File.WriteAllText(strServed, "TradeNet 4.1.10" & vbCrLf & "Customs 2024.1" & vbCrLf)
            Assert.True(CallMain(frm, "_CheckforUpdates"))
            Assert.Equal("4.1.10", AppPublicVariables.pstrNewAppUpdateVersion)

            File.WriteAllText(strLocal, "TradeNet 4.1.10" & vbCrLf & "Customs 2024.1" & vbCrLf)
            ' Reversed case: the served 4.1.9 is older than the local 4.1.10 and the Customs lines
            ' match, so no update is reported.
            File.WriteAllText(strServed, "TradeNet 4.1.9" & vbCrLf & "Customs 2024.1" & vbCrLf)
            Assert.False(CallMain(frm, "_CheckforUpdates"))

            ' TradeNet is now equal at 4.1.10, but the Customs line goes from 2024.1 to 2024.2.
            ' That second line alone is enough to report an update.
            File.WriteAllText(strServed, "TradeNet 4.1.10" & vbCrLf & "Customs 2024.2" & vbCrLf)
            Assert.True(CallMain(frm, "_CheckforUpdates"))
        End Using
        ' Only the local file is removed; the served file stays in the per-run Folder.
        File.Delete(strLocal)
    End Sub

    <Fact>
    Public Sub TheHourlyCheckKeepsOfferingAnUpdateUntilItIsInstalled()
        Dim strSystem As String = CalnoRixRegReader.getSystemDirectory()
        Dim strServed As String = Path.Combine(LocalVendorHost.Folder, "tradenet", "update", "ver.dat")
        Directory.CreateDirectory(Path.GetDirectoryName(strServed))
        File.WriteAllText(strSystem & "ver.dat", "TradeNet 4.1.9" & vbCrLf & "Customs 2024.1" & vbCrLf)
        File.WriteAllText(strServed, "TradeNet 4.1.10" & vbCrLf & "Customs 2024.1" & vbCrLf)
        Using frm As New frmMain
            ' The second run still returns True. Together with the check after the form, this
            ' shows the first run did not replace the local ver.dat with the served one, so the
            ' update is offered again.
            Assert.True(CallMain(frm, "PerformLiveUpdates"))
            Assert.True(CallMain(frm, "PerformLiveUpdates"))
        End Using
        Assert.StartsWith("TradeNet 4.1.9", File.ReadAllText(strSystem & "ver.dat"))
        ' Removes the local ver.dat and the ver_old/ver_new copies the update jobs may leave
        ' beside it.
        For Each strFile As String In {"ver.dat", "ver_old.dat", "ver_new.dat"}
            File.Delete(strSystem & strFile)
        Next
    End Sub

    <Fact>
    Public Sub TheUpdaterGetsTheServedVersionAsOneArgument()
        Dim strSystem As String = CalnoRixRegReader.getSystemDirectory()
        Dim strServed As String = Path.Combine(LocalVendorHost.Folder, "tradenet", "update", "ver.dat")
        Directory.CreateDirectory(Path.GetDirectoryName(strServed))
        ' Copies a stub LiveUpdate.exe from the stubs build output, five folders above the test
        ' binaries, into the system directory. The assertion below reads the started.log that this
        ' stub writes, recording its arguments and working directory.
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "stubs", "Started", "bin", "Debug", "net48", "LiveUpdate.exe"), strSystem & "LiveUpdate.exe", True)
        File.WriteAllText(strSystem & "ver.dat", "TradeNet 4.1.9" & vbCrLf & "Customs 2024.1" & vbCrLf)
        ' The served version contains a space. The assertion checks that it reaches the updater
        ' whole, as args=[4.2.0 Beta], and not as two arguments.
        File.WriteAllText(strServed, "TradeNet 4.2.0 Beta" & vbCrLf & "Customs 2024.1" & vbCrLf)
        Using frm As New frmMain
            CallMain(frm, "PerformCheckAndForceUpdates")
        End Using
        Assert.Contains("LiveUpdate.exe args=[4.2.0 Beta] cwd=", File.ReadAllText(strSystem & "started.log"))
        For Each strFile As String In {"LiveUpdate.exe", "started.log", "ver.dat", "ver_old.dat"}
            File.Delete(strSystem & strFile)
        Next
    End Sub

    <Fact>
    Public Sub AnnouncementShowsOnceForTheSameTextAgainForANewOne()
        ' A random user ID gives a fresh per-user "-ann.dat" file in the database directory, so no
        ' earlier run's record suppresses the first showing.
        AppPublicVariables.pstrUserID = "ANN" & Guid.NewGuid().ToString("N").Substring(0, 8)
        ' The announcement text holds a line feed, so remembering and comparing the shown text
        ' must also work for multi-line content.
        Dim strXml As String = "<ANN><A><C>3</C><D>Maintenance on Sunday." & vbLf & "Send permits before then.</D></A></ANN>"
        Using frm As New frmMain
            Dim fldShown As FieldInfo = Field(frm, "mbolShowSystemAnouncement")
            CallMain(frm, "NotifierShowWindow", strXml)
            Assert.True(fldShown.GetValue(frm))

            ' The next start: the same text is not shown again, a new one is.
            fldShown.SetValue(frm, False)
            CallMain(frm, "NotifierShowWindow", strXml)
            Assert.False(fldShown.GetValue(frm))
            ' Changing one word makes the text differ from the remembered one, so it is shown
            ' again.
            CallMain(frm, "NotifierShowWindow", strXml.Replace("Sunday", "Monday"))
            Assert.True(fldShown.GetValue(frm))
        End Using
        ' Removes the per-user file that remembers the last shown text.
        File.Delete(CalnoRixRegReader.getDatabaseDirectory() & AppPublicVariables.pstrUserID & "-ann.dat")
    End Sub

    <Fact>
    Public Sub ExchangeRatePageRowsBecomeCurrentRatesPerUnit()
        ' Two codes with the same random two-letter tail, one starting with Q and one with Z (for
        ' example QAB and ZAB). ORDER BY Currency_Code then puts the Q row first, as the row-index
        ' asserts below expect.
        Dim strCodes() As String = {"Q" & Chr(65 + New Random().Next(26)) & Chr(65 + New Random().Next(26)), ""}
        strCodes(1) = "Z" & strCodes(0).Substring(1)
        ' The second code is wrapped in <b> and the first description contains &amp;. The asserts
        ' show that tags are stripped and entities decoded ("Test & Dollar"). The rate is per
        ' unit: 0.9310 quoted for 100 units gives 0.9310 / 100 = 0.00931.
        Dim strPage As String = "<table><tr><th>Currency</th><th>Description</th><th>Unit</th><th>Rate (S$)</th></tr>" & _
            "<tr><td>" & strCodes(0) & "</td><td>Test &amp; Dollar</td><td>1</td><td>1.3215</td></tr>" & _
            "<tr><td><b>" & strCodes(1) & "</b></td><td>Test Yen</td><td>100</td><td>0.9310</td></tr></table>"
        Using frm As New frmMain
            ' The result is the number of rates stored, 2; the <th> header row is not counted.
            Assert.Equal(2, CallMain(frm, "UpdateExchangeRates", strPage))
        End Using
        Dim dtRates As DataTable = DBHelper.GetDataTable("SELECT Currency_Code, Currency_Name, Exchange_Rate FROM ttec_currency_exchange_rate " & _
            "WHERE Currency_Code IN (@p0, @p1) ORDER BY Currency_Code", strCodes(0), strCodes(1))
        Assert.Equal(2, dtRates.Rows.Count)
        Assert.Equal("Test & Dollar", dtRates.Rows(0)("Currency_Name").ToString.Trim)
        Assert.Equal(1.3215, CDbl(dtRates.Rows(0)("Exchange_Rate")), 6)
        Assert.Equal(0.00931, CDbl(dtRates.Rows(1)("Exchange_Rate")), 6)
    End Sub

    <Fact>
    Public Sub CCNExportWritesTheCodeTableAsCsv()
        Dim strCode As String = "C" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim strFile As String = Path.Combine(Path.GetTempPath(), strCode & ".csv")
        ' The name holds both a comma and double quotes. The CSV must therefore quote the field
        ' and double the inner quotes: Test, "land" is written as "Test, ""land""".
        DBHelper.ExecuteNonQuery("INSERT INTO ttec_country_code (Country_Code, Country_Name) VALUES (@p0, @p1)", strCode, "Test, ""land""")
        Using frm As New CCN.frmExport
            frm.DisplayCRNumber = "CR1"
            frm.DisplayUserID = "U1"
            ' CR number and user ID are set before Bind_Controls, and Bind_Controls runs before
            ' the export.
            frm.Bind_Controls()
            ' At least 1 rather than exactly 1, because the table may already hold other rows.
            Assert.True(frm.ExportCodeTable("ttec_country_code", strFile) >= 1)
        End Using
        Dim strLines() As String = File.ReadAllLines(strFile)
        ' The header starts with the two column names and is followed by a comma, so more columns
        ' come after them.
        Assert.StartsWith("Country_Code,Country_Name,", strLines(0))
        ' Written out, the expected text is the code, a comma, "Test, ""land""" and a comma, so
        ' the quoted name is followed by another field.
        Assert.Contains(strCode & ",""Test, """"land"""""",", File.ReadAllText(strFile))
        File.Delete(strFile)
        ' Removes the inserted row, since ttec_country_code is shared with other tests.
        DBHelper.ExecuteNonQuery("DELETE FROM ttec_country_code WHERE Country_Code = @p0", strCode)
    End Sub

End Class
