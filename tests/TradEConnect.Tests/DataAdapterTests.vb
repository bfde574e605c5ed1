Imports TradEConnectDC

''' <summary>TradeNet message import (CalnorixDataAdapter) into the TradEPermit.UC model and the ttec_ted_* tables.</summary>
Public Class DataAdapterTests
    Private Shared ReadOnly mstrToday As String = Date.Today.ToString("yyyyMMdd")

    ''' <summary>A new account (user ID = CR number) drawing job numbers from range SEQRANGE_B (1 to 500), logged in.</summary>
    Private Shared Function NewAccount(Optional ByVal strRange As String = "SEQRANGE_B") As String
        DBHelper.EnsureDatabase()
        Dim strCR As String = "CR" & Guid.NewGuid().ToString("N").Substring(0, 10)
        Dim objAccount As New TradEConnectUC.Account(strCR)
        objAccount.CRNumber = strCR
        objAccount.MailboxTypeForSequence = strRange
        objAccount.Save()
        Dim objRange As New TradEConnectUC.SequenceNumber(strCR, "SEQRANGE_B")
        objRange.PermitStartSequence = 1
        objRange.PermitEndSequence = 500
        objRange.Save()
        AppPublicVariables.pstrCRNumber = strCR
        AppPublicVariables.pstrUserID = strCR
        AppPublicVariables.pstrMailboxID = "MB" & strCR
        Return strCR
    End Function

    Private Shared Function DataFile(ByVal strKind As String) As String
        Return File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", strKind & ".xml"))
    End Function

    Private Shared Function Import(ByVal strXml As String, ByRef strError As String) As Boolean
        strError = ""
        Return New CalnorixDataAdapter().ProcessImportMessage("", strXml, strError)
    End Function

    Private Shared Function JobNumbers(ByVal strCR As String) As List(Of String)
        Dim lstJobs As New List(Of String)
        For Each drRow As DataRow In DBHelper.GetDataTable("SELECT Job_Number FROM ttec_ted_trade_net_message WHERE CR_Number = @p0 ORDER BY rowid", strCR).Rows
            lstJobs.Add(CStr(drRow(0)))
        Next
        Return lstJobs
    End Function

    <Theory>
    <InlineData("InPayment", "IPTDEC")>
    <InlineData("InNonPayment", "INPDEC")>
    <InlineData("Outward", "OUTDEC")>
    <InlineData("TranshipmentMovement", "TNPDEC")>
    <InlineData("CertificateOfOrigin", "COODEC")>
    Public Sub ImportSavesEachKindListsItAndLoadRecordReadsItBack(ByVal strKind As String, ByVal strCode As String)
        Dim strCR As String = NewAccount()
        Dim strError As String = ""
        Assert.True(Import(DataFile(strKind), strError), strError)

        Dim strJob As String = mstrToday & "0001"
        Assert.Equal("85171200", DBHelper.ExecuteScalar("SELECT HS_Code FROM ttec_ted_item WHERE Job_Number = @p0 AND CR_Number = @p1", strJob, strCR))
        Assert.Equal(1L, DBHelper.ExecuteScalar("SELECT COUNT(*) FROM ttec_ted_header WHERE Job_Number = @p0 AND CR_Number = @p1 AND Message_Type = @p2", strJob, strCR, strCode))

        Dim dtList As DataTable = New pnlDataAdapterExplorer().LoadTradeNetMessages()
        Assert.Equal(1, dtList.Rows.Count)
        Assert.Equal({strJob, strCR, strCode, "I"}, {dtList.Rows(0)(0), dtList.Rows(0)(1), dtList.Rows(0)(2), dtList.Rows(0)(4)})

        Dim objDeclaration As TradEPermit.UC.Declaration = Activator.CreateInstance(GetType(TradEPermit.UC.Declaration).Assembly.GetType("TradEPermit.UC." & strKind))
        objDeclaration.LoadRecord(strJob, strCR, strCR, strCode)
        Assert.Equal(strCode, objDeclaration.TradeNetMessage.MessageType)
        Assert.Equal("MB" & strCR, objDeclaration.Header.DeclarantID)
        Assert.Equal(New Date(2024, 3, 5, 10, 15, 0), objDeclaration.Header.SubmissionDatetime)
        Assert.Equal("NO MARKS", objDeclaration.Items(0).ItemMarksAndNumbers(0).MarksAndNumbers)
        Assert.Equal(25.5, objDeclaration.Summary.TotalGrossWeightValue)
        Assert.Equal("S1234567A", objDeclaration.Parties(0).ICNumber)
    End Sub

    <Fact>
    Public Sub ImportedPartsKeepTheirNesting()
        Dim strCR As String = NewAccount()
        Dim strError As String = ""
        Assert.True(Import(DataFile("InPayment"), strError), strError)
        Assert.True(Import(DataFile("Outward"), strError), strError)

        Dim objInPayment As New TradEPermit.UC.InPayment
        objInPayment.LoadRecord(mstrToday & "0001", strCR, strCR, "IPTDEC")
        Assert.Equal({"P1", "P2"}, {objInPayment.HeaderCustomsProcedureCodes(0).HeaderCustomsProcessingCodes(0).ProcessingCodeOne,
                                    objInPayment.HeaderCustomsProcedureCodes(0).HeaderCustomsProcessingCodes(0).ProcessingCodeTwo})
        Assert.Equal("CASC1", objInPayment.Items(0).ItemCASCProducts(0).CASCProductCode)
        Assert.Equal(1000.5, objInPayment.Invoices(0).TotalInvoiceAmount)
        Assert.Equal({"First remark", "Second remark"}, {objInPayment.HeaderRemarks(0).Remarks, objInPayment.HeaderRemarks(1).Remarks})

        Dim objOutward As New TradEPermit.UC.Outward
        objOutward.LoadRecord(mstrToday & "0002", strCR, strCR, "OUTDEC")
        Assert.Equal("Mobile phones", objOutward.Items(0).ItemCertificate.ItemDescriptions(0).Description1)
        Assert.Equal("INV-9", objOutward.Items(0).ItemCertificate.ItemInvoiceNumber)
        Assert.Equal("AFT", objOutward.Certificate.CertificateDetails(0).CertificateType)
        Assert.Equal({"IN", "OU"}, {objOutward.Transports(0).Direction, objOutward.Transports(1).Direction})
    End Sub

    <Fact>
    Public Sub ProcessingCodesOfLaterProcedureCodesAndADeclarantWithoutTelephoneAreKept()
        Dim strCR As String = NewAccount()
        Dim strError As String = ""
        Dim strSecondCode As String = "<CustomsProcedureCodeInformation><CustomsProcedureCode>BKT</CustomsProcedureCode>" &
            "<CPCProcessingCode><ProcessingCodeOne>Q1</ProcessingCodeOne></CPCProcessingCode></CustomsProcedureCodeInformation><SubmissionDatetime>"
        Assert.True(Import(DataFile("InPayment").Replace("<SubmissionDatetime>", strSecondCode), strError), strError)
        Assert.True(Import(DataFile("TranshipmentMovement").Replace("<SubmissionDatetime>", strSecondCode), strError), strError)
        Assert.True(Import(DataFile("CertificateOfOrigin").Replace("<Telephone>61234567</Telephone>", ""), strError), strError)

        Dim objInPayment As New TradEPermit.UC.InPayment
        objInPayment.LoadRecord(mstrToday & "0001", strCR, strCR, "IPTDEC")
        Assert.Equal("Q1", objInPayment.HeaderCustomsProcedureCodes(1).HeaderCustomsProcessingCodes(0).ProcessingCodeOne)
        Dim objCertificate As New TradEPermit.UC.CertificateOfOrigin
        objCertificate.LoadRecord(mstrToday & "0003", strCR, strCR, "COODEC")
        Assert.Equal("DT", objCertificate.Parties(0).Type)
    End Sub

    <Fact>
    Public Sub JobNumbersFollowTheRangeAndRestartEachDay()
        Dim strCR As String = NewAccount()
        Dim strError As String = ""
        Assert.True(Import(DataFile("InPayment"), strError), strError)
        Assert.True(Import(DataFile("InPayment"), strError), strError)
        ' The stored date is yesterday's: numbering restarts at the range start, and stops at the range end.
        DBHelper.ExecuteNonQuery("UPDATE ttec_sequence_number SET Permit_Sequence_Date = @p0, Permit_Start_Sequence = 499 WHERE Company_CR_Number = @p1", Date.Today.AddDays(-1), strCR)
        Assert.True(Import(DataFile("InPayment"), strError), strError)
        Assert.True(Import(DataFile("InPayment"), strError), strError)
        Assert.False(Import(DataFile("InPayment"), strError))
        Assert.Equal("Invalid Job Number. Please check User Profile.", strError)
        Assert.Equal({mstrToday & "0001", mstrToday & "0002", mstrToday & "0499", mstrToday & "0500"}, JobNumbers(strCR))
    End Sub

    <Fact>
    Public Sub AJobNumberAlreadyStoredIsRefused()
        Dim strCR As String = NewAccount()
        Dim strError As String = ""
        Assert.True(Import(DataFile("InPayment"), strError), strError)
        DBHelper.ExecuteNonQuery("UPDATE ttec_sequence_number SET Permit_Sequence_Date = @p0 WHERE Company_CR_Number = @p1", Date.Today.AddDays(-1), strCR)
        Assert.False(Import(DataFile("InPayment"), strError))
        Assert.Equal("Job Number " & mstrToday & "0001 is already exists in system.", strError)
        Assert.Equal(1, JobNumbers(strCR).Count)
    End Sub

    <Fact>
    Public Sub MalformedMessagesAreRefusedWithTheirReason()
        Dim strCR As String = NewAccount()
        Dim strError As String = ""
        Assert.False(Import(DataFile("InPayment").Replace("<ArrivalDate>20240304", "<ArrivalDate>4 March"), strError))
        Assert.StartsWith("JobNumber:" & mstrToday & "0001; Field:ArrivalDate; Error:", strError)
        Assert.False(Import("<TradeNetMessage><InPayment/></TradeNetMessage>", strError))
        Assert.Equal("No TransactionSet in the message.", strError)
        Assert.False(Import("<TradeNetMessage><TransactionSet>", strError))
        Assert.NotEqual("", strError)
        Assert.Empty(JobNumbers(strCR))

        NewAccount("")
        Assert.False(Import(DataFile("InPayment"), strError))
        Assert.Equal("No sequence number range assigned to this account. Please check Account Configuration.", strError)
    End Sub

    <Fact>
    Public Sub ArchiveZipsTheImportedFiles()
        Dim strDir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(strDir)
        Dim strFiles() As String = {Path.Combine(strDir, "a.xml"), Path.Combine(strDir, "b.xml")}
        File.WriteAllText(strFiles(0), DataFile("InPayment"))
        File.WriteAllText(strFiles(1), "second")
        Assert.True(ZipUtility.CreateZip(strFiles, Path.Combine(strDir, "ArchiveData.zip")))
        Using objZip As System.IO.Compression.ZipArchive = System.IO.Compression.ZipFile.OpenRead(Path.Combine(strDir, "ArchiveData.zip"))
            Assert.Equal({"a.xml", "b.xml"}, objZip.Entries.Select(Function(objEntry) objEntry.FullName).ToArray())
            Using objReader As New StreamReader(objZip.Entries(0).Open())
                Assert.Equal(DataFile("InPayment"), objReader.ReadToEnd())
            End Using
        End Using
    End Sub
End Class
