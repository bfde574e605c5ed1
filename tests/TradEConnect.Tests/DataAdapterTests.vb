Imports TradEConnectDC

''' <summary>TradeNet message import (CalnorixDataAdapter) into the TradEPermit.UC model and the ttec_ted_* tables.</summary>
Public Class DataAdapterTests
    ''' <summary>
    ''' This is read once per test run. Expected job numbers are this yyyyMMdd date followed by a
    ''' four-digit counter, such as the date followed by 0001.
    ''' </summary>
    Private Shared ReadOnly mstrToday As String = Date.Today.ToString("yyyyMMdd")

    ''' <summary>A new account (user ID = CR number) drawing job numbers from range SEQRANGE_B (1 to 500), logged in.</summary>
    Private Shared Function NewAccount(Optional ByVal strRange As String = "SEQRANGE_B") As String
        DBHelper.EnsureDatabase()
        ' "CR" plus ten hex characters gives each test its own account. Every query and reload
        ' below filters by CR number, so rows from different tests never mix.
        Dim strCR As String = "CR" & Guid.NewGuid().ToString("N").Substring(0, 10)
        Dim objAccount As New TradEConnectUC.Account(strCR)
        objAccount.CRNumber = strCR
        ' This names the range the account draws from. Passing "" leaves the account without one,
        ' which the malformed-message test relies on.
        objAccount.MailboxTypeForSequence = strRange
        objAccount.Save()
        ' The range row is always saved under SEQRANGE_B, whatever strRange is.
        Dim objRange As New TradEConnectUC.SequenceNumber(strCR, "SEQRANGE_B")
        ' Counters run from 1 to 500. The daily-restart test moves the start to 499 so that it
        ' reaches the end after two imports.
        objRange.PermitStartSequence = 1
        objRange.PermitEndSequence = 500
        objRange.Save()
        ' These shared variables act as the login. The mailbox ID "MB" & CR is the value later
        ' expected back as the header's DeclarantID.
        AppPublicVariables.pstrCRNumber = strCR
        AppPublicVariables.pstrUserID = strCR
        AppPublicVariables.pstrMailboxID = "MB" & strCR
        Return strCR
    End Function

    Private Shared Function DataFile(ByVal strKind As String) As String
        ' The sample messages sit in the Data folder beside the test assembly. They are returned
        ' as text so each test can edit them with Replace before importing.
        Return File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", strKind & ".xml"))
    End Function

    Private Shared Function Import(ByVal strXml As String, ByRef strError As String) As Boolean
        ' The message is cleared first, so text left over from an earlier call cannot be read as
        ' this call's error.
        strError = ""
        ' ProcessImportMessage returns True when the message is stored. Otherwise it returns False
        ' and sets strError to the reason.
        Return New CalnorixDataAdapter().ProcessImportMessage("", strXml, strError)
    End Function

    Private Shared Function JobNumbers(ByVal strCR As String) As List(Of String)
        Dim lstJobs As New List(Of String)
        ' Ordering by rowid lists job numbers in insert order, which is the order the sequence
        ' assertions compare.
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

        ' A fresh account's first import takes counter 0001 under today's date.
        Dim strJob As String = mstrToday & "0001"
        Assert.Equal("85171200", DBHelper.ExecuteScalar("SELECT HS_Code FROM ttec_ted_item WHERE Job_Number = @p0 AND CR_Number = @p1", strJob, strCR))
        ' Exactly one header must carry the message code of the kind under test. For example, the
        ' InPayment theory row expects IPTDEC.
        Assert.Equal(1L, DBHelper.ExecuteScalar("SELECT COUNT(*) FROM ttec_ted_header WHERE Job_Number = @p0 AND CR_Number = @p1 AND Message_Type = @p2", strJob, strCR, strCode))

        ' Other tests store messages under their own accounts, yet one row is expected, so the
        ' list is expected to cover only the account NewAccount logged in.
        Dim dtList As DataTable = New pnlDataAdapterExplorer().LoadTradeNetMessages()
        Assert.Equal(1, dtList.Rows.Count)
        ' The row is checked on columns 0, 1, 2 and 4: job number, CR number, message code and
        ' "I".
        Assert.Equal({strJob, strCR, strCode, "I"}, {dtList.Rows(0)(0), dtList.Rows(0)(1), dtList.Rows(0)(2), dtList.Rows(0)(4)})

        ' The Declaration subclass is looked up by name in Declaration's own assembly. For
        ' example, "Outward" gives TradEPermit.UC.Outward, so one theory covers every kind.
        Dim objDeclaration As TradEPermit.UC.Declaration = Activator.CreateInstance(GetType(TradEPermit.UC.Declaration).Assembly.GetType("TradEPermit.UC." & strKind))
        ' LoadRecord reads the stored rows back by job number, CR number (passed twice) and
        ' message code.
        objDeclaration.LoadRecord(strJob, strCR, strCR, strCode)
        Assert.Equal(strCode, objDeclaration.TradeNetMessage.MessageType)
        Assert.Equal("MB" & strCR, objDeclaration.Header.DeclarantID)
        ' The submission time, marks, gross weight and party IC number come from the sample files
        ' and must survive the store-and-reload round trip.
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
        ' The Outward import took counter 0002, so the InPayment record is loaded as 0001 and the
        ' Outward record below as 0002.
        objInPayment.LoadRecord(mstrToday & "0001", strCR, strCR, "IPTDEC")
        Assert.Equal({"P1", "P2"}, {objInPayment.HeaderCustomsProcedureCodes(0).HeaderCustomsProcessingCodes(0).ProcessingCodeOne,
                                    objInPayment.HeaderCustomsProcedureCodes(0).HeaderCustomsProcessingCodes(0).ProcessingCodeTwo})
        Assert.Equal("CASC1", objInPayment.Items(0).ItemCASCProducts(0).CASCProductCode)
        Assert.Equal(1000.5, objInPayment.Invoices(0).TotalInvoiceAmount)
        ' Two remarks must come back as two rows in message order.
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
        ' The snippet ends with the tag it replaces, so the Replace inserts a second procedure
        ' code just before SubmissionDatetime and keeps that tag in place.
        Dim strSecondCode As String = "<CustomsProcedureCodeInformation><CustomsProcedureCode>BKT</CustomsProcedureCode>" &
            "<CPCProcessingCode><ProcessingCodeOne>Q1</ProcessingCodeOne></CPCProcessingCode></CustomsProcedureCodeInformation><SubmissionDatetime>"
        Assert.True(Import(DataFile("InPayment").Replace("<SubmissionDatetime>", strSecondCode), strError), strError)
        Assert.True(Import(DataFile("TranshipmentMovement").Replace("<SubmissionDatetime>", strSecondCode), strError), strError)
        ' This removes the declarant's telephone; the party must still be stored with type DT.
        Assert.True(Import(DataFile("CertificateOfOrigin").Replace("<Telephone>61234567</Telephone>", ""), strError), strError)

        Dim objInPayment As New TradEPermit.UC.InPayment
        objInPayment.LoadRecord(mstrToday & "0001", strCR, strCR, "IPTDEC")
        ' Index 1 is the inserted second procedure code. Its processing code must be kept under it
        ' and not under the first procedure code.
        Assert.Equal("Q1", objInPayment.HeaderCustomsProcedureCodes(1).HeaderCustomsProcessingCodes(0).ProcessingCodeOne)
        Dim objCertificate As New TradEPermit.UC.CertificateOfOrigin
        ' Three imports ran in order, so the certificate of origin is job 0003.
        objCertificate.LoadRecord(mstrToday & "0003", strCR, strCR, "COODEC")
        Assert.Equal("DT", objCertificate.Parties(0).Type)
    End Sub

    Private Shared Function Reload(ByVal strKind As String, ByVal strCode As String, ByVal intJob As Integer, ByVal strCR As String) As TradEPermit.UC.Declaration
        Dim objDeclaration As TradEPermit.UC.Declaration = Activator.CreateInstance(GetType(TradEPermit.UC.Declaration).Assembly.GetType("TradEPermit.UC." & strKind))
        ' The job counter is padded to four digits, so 3 becomes the date followed by "0003".
        ' Callers pass counters in their import order.
        objDeclaration.LoadRecord(mstrToday & intJob.ToString("0000"), strCR, strCR, strCode)
        Return objDeclaration
    End Function

    Private Shared Function Party(ByVal objDeclaration As TradEPermit.UC.Declaration, ByVal strType As String) As TradEPermit.UC.Party
        For Each objParty As TradEPermit.UC.Party In objDeclaration.Parties
            ' This returns the first party of the given type, or Nothing when none has it.
            If objParty.Type = strType Then Return objParty
        Next
        Return Nothing
    End Function

    ''' <summary>Repeated children, two-part names and descriptions of exactly 51 characters, read by the four cargo parsers.</summary>
    <Theory>
    <InlineData("InPayment", "IPTDEC")>
    <InlineData("InNonPayment", "INPDEC")>
    <InlineData("Outward", "OUTDEC")>
    <InlineData("TranshipmentMovement", "TNPDEC")>
    Public Sub RepeatedChildrenAndLongTextsAreReadWhole(ByVal strKind As String, ByVal strCode As String)
        Dim strCR As String = NewAccount()
        Dim strError As String = ""
        Dim strName As String = "<PartyName><Name>Exporter</Name><Name>Trading Pte Ltd</Name></PartyName>"
        ' Three edits follow. Two seal IDs go into the transport equipment. Exporter, claimant and
        ' manufacturer parties each get a two-line name. A 51-character description (50 'A's and
        ' one 'B') goes in with a CASC product that has two additional identifications.
        Dim strXml As String = DataFile(strKind) _
            .Replace("</TransportEquipment>", "<TransportEquipmentSeal><SealID>SEAL1</SealID><SealID>SEAL2</SealID></TransportEquipmentSeal></TransportEquipment>") _
            .Replace("</Party>", "<ExporterParty><PartyDetail>" & strName & "</PartyDetail></ExporterParty><ClaimantParty><PartyDetail>" & strName & "</PartyDetail></ClaimantParty><ManufacturerParty><PartyDetail>" & strName & "</PartyDetail></ManufacturerParty></Party>") _
            .Replace("<ShippingMarksInformation>", "<GoodsDescription>" & New String("A"c, 50) & "B</GoodsDescription><CASCProduct><CASCProductCode>CASC2</CASCProductCode>" &
                     "<AdditionalCASCIdentification><CASCCodeOne>A1</CASCCodeOne><CASCCodeTwo>A2</CASCCodeTwo><CASCCodeThree>A3</CASCCodeThree></AdditionalCASCIdentification>" &
                     "<AdditionalCASCIdentification><CASCCodeOne>B1</CASCCodeOne><CASCCodeTwo>B2</CASCCodeTwo></AdditionalCASCIdentification></CASCProduct><ShippingMarksInformation>")
        Assert.True(Import(strXml, strError), strError)

        Dim objDeclaration As TradEPermit.UC.Declaration = Reload(strKind, strCode, 1, strCR)
        ' With two SealID children, the equipment's seal ID is expected to be the second, SEAL2.
        Assert.Equal("SEAL2", objDeclaration.CargoTransportEquipments(0).TransportEquipmentSealID)
        ' The inserted description is read at index 1 and is expected to split as 50 characters
        ' into Description1 and the remaining "B" into Description2.
        Assert.Equal({New String("A"c, 50), "B"}, {objDeclaration.Items(0).ItemDescriptions(1).Description1, objDeclaration.Items(0).ItemDescriptions(1).Description2})
        Dim lstAdditionals As List(Of TradEPermit.UC.ItemCASCProductAdditional) = objDeclaration.Items(0).ItemCASCProducts.Last().ItemCASCProductAdditionals
        ' The second identification sends no third code, and it must read back as "" rather than
        ' take a value from the first identification.
        Assert.Equal({"A1", "A2", "A3", "B1", "B2", ""}, {lstAdditionals(0).CASCCodeOne, lstAdditionals(0).CASCCodeTwo, lstAdditionals(0).CASCCodeThree,
                                                        lstAdditionals(1).CASCCodeOne, lstAdditionals(1).CASCCodeTwo, lstAdditionals(1).CASCCodeThree})
        ' Two identifications must give exactly two rows, with none left over from the end of the
        ' product.
        Assert.Equal(2, lstAdditionals.Count)
        For Each objParty As TradEPermit.UC.Party In objDeclaration.Parties
            If objParty.Type = "EX" OrElse objParty.Type = "CC" OrElse objParty.Type = "MF" Then
                ' Parties of types EX, CC and MF must each keep both name lines: the first in
                ' PartyName1 and the second in PartyName2.
                Assert.Equal({"Exporter", "Trading Pte Ltd"}, {objParty.PartyName1, objParty.PartyName2})
            End If
        Next
        ' The outward leg follows the inward one.
        For Each objTransport As TradEPermit.UC.Transport In objDeclaration.Transports
            If objTransport.Direction = "IN" Then
                ' The inward leg gets sequence 1 and the outward leg gets 2.
                Assert.Equal(1, objTransport.SequenceNumber)
            Else
                Assert.Equal(2, objTransport.SequenceNumber)
            End If
        Next
    End Sub

    <Fact>
    Public Sub OutwardCountersAndOtherRepeatsKeepEachEntry()
        Dim strCR As String = NewAccount()
        Dim strError As String = ""
        Dim strOutward As String = DataFile("Outward")
        ' Splitting on the item tags leaves the first item's inner text at index 1. That text is
        ' repeated below to build many items.
        Dim strItem As String = strOutward.Split({"<Item>", "</Item>"}, StringSplitOptions.None)(1)
        Dim strXml As String = strOutward _
            .Replace("<SubmissionDatetime>", "<CustomsProcedureCodeInformation><CustomsProcedureCode>BKT</CustomsProcedureCode>" &
                     "<CPCProcessingCode><ProcessingCodeOne>Q1</ProcessingCodeOne></CPCProcessingCode></CustomsProcedureCodeInformation><SubmissionDatetime>") _
            .Replace("</Certificate>", "<CertificateDetail><SequenceNumeric>2</SequenceNumeric><CertificateType>ORG</CertificateType></CertificateDetail>" &
                     String.Concat(Enumerable.Repeat("<AdditionalCertificateDetails>ADD</AdditionalCertificateDetails>", 6)) & "</Certificate>") _
            .Replace("<Summary>", String.Concat(Enumerable.Repeat("<Item>" & strItem & "</Item>", 50)) & "<Summary>")
        Assert.True(Import(strXml, strError), strError)
        ' An outward leg alone; an outward leg listed before the inward one.
        Dim strInwardLeg As String = strOutward.Split({"<Transport>", "<OutwardTransport>"}, StringSplitOptions.None)(1)
        ' Piece 1 runs from after <OutwardTransport> to </Transport>. The opening tag is put back
        ' in front to rebuild the whole outward leg.
        Dim strOutwardLeg As String = "<OutwardTransport>" & strOutward.Split({"<OutwardTransport>", "</Transport>"}, StringSplitOptions.None)(1)
        Assert.True(Import(strOutward.Replace(strInwardLeg, ""), strError), strError)
        ' The outward leg is placed ahead of the inward leg, so the legs arrive in reverse order.
        Assert.True(Import(DataFile("InNonPayment").Replace("<InwardTransport>", strOutwardLeg & "<InwardTransport>"), strError), strError)
        ' An XML comment between the two ShippingMarks lines must not stop the second line from
        ' being read.
        Assert.True(Import(DataFile("TranshipmentMovement").Replace("<ShippingMarks>NO MARKS</ShippingMarks>", "<ShippingMarks>NO MARKS</ShippingMarks><!-- second line --><ShippingMarks>LOT 2</ShippingMarks>"), strError), strError)
        ' A declaring agent party with a two-line name is added; it is read back below as type AE.
        Assert.True(Import(DataFile("CertificateOfOrigin").Replace("</Party>", "<DeclaringAgentParty><PartyName><Name>Agent</Name><Name>Pte Ltd</Name></PartyName></DeclaringAgentParty></Party>"), strError), strError)

        ' The five imports above ran in order, so they are reloaded as jobs 1 to 5.
        Dim objOutward As TradEPermit.UC.Declaration = Reload("Outward", "OUTDEC", 1, strCR)
        Assert.Equal(2, objOutward.HeaderCustomsProcedureCodes.Count)
        Assert.Equal({"AEO", "BKT"}, {objOutward.HeaderCustomsProcedureCodes(0).CustomsProcedureCode, objOutward.HeaderCustomsProcedureCodes(1).CustomsProcedureCode})
        Assert.Equal(1, objOutward.HeaderCustomsProcedureCodes(1).HeaderCustomsProcessingCodes.Count)
        Assert.Equal("Q1", objOutward.HeaderCustomsProcedureCodes(1).HeaderCustomsProcessingCodes(0).ProcessingCodeOne)
        Assert.Equal(2, objOutward.Certificate.CertificateDetails.Count)
        Assert.Equal({"AFT", "ORG"}, {objOutward.Certificate.CertificateDetails(0).CertificateType, objOutward.Certificate.CertificateDetails(1).CertificateType})
        ' Six AdditionalCertificateDetails were sent, and five rows are expected back.
        Assert.Equal(5, objOutward.Certificate.CertificateDetailsOthers.Count)
        Assert.Equal(50, objOutward.Items.Count)
        For Each objItem As TradEPermit.UC.Item In objOutward.Items
            Assert.Equal("85171200", objItem.HSCode)
        Next
        Dim objAlone As TradEPermit.UC.Declaration = Reload("Outward", "OUTDEC", 2, strCR)
        Assert.Equal(1, objAlone.Transports.Count)
        ' A lone outward leg takes sequence 1, because numbering follows the legs actually
        ' present.
        Assert.Equal(1, objAlone.Transports(0).SequenceNumber)
        Dim objFirstOutward As TradEPermit.UC.Declaration = Reload("InNonPayment", "INPDEC", 3, strCR)
        ' The legs are kept in message order, so the outward leg comes first here.
        Assert.Equal({"OU", "MV OCEAN", "IN", "MV SEA STAR"}, {objFirstOutward.Transports(0).Direction, objFirstOutward.Transports(0).VesselName, objFirstOutward.Transports(1).Direction, objFirstOutward.Transports(1).VesselName})
        Dim objMarks As TradEPermit.UC.Declaration = Reload("TranshipmentMovement", "TNPDEC", 4, strCR)
        Assert.Equal(2, objMarks.Items(0).ItemMarksAndNumbers.Count)
        Assert.Equal({"NO MARKS", "LOT 2"}, {objMarks.Items(0).ItemMarksAndNumbers(0).MarksAndNumbers, objMarks.Items(0).ItemMarksAndNumbers(1).MarksAndNumbers})
        Assert.Equal("Pte Ltd", Party(Reload("CertificateOfOrigin", "COODEC", 5, strCR), "AE").PartyName2)
    End Sub

    <Fact>
    Public Sub TransportLegsEachKeepTheirOwnRow()
        Dim strCR As String = NewAccount()
        Dim strError As String = ""
        ' A comment ahead of the inward leg.
        Assert.True(Import(DataFile("InPayment").Replace("<InwardTransport>", "<!-- leg 1 --><InwardTransport>"), strError), strError)

        Dim objInPayment As TradEPermit.UC.Declaration = Reload("InPayment", "IPTDEC", 1, strCR)
        Assert.Equal({"IN", "MV SEA STAR"}, {objInPayment.Transports(0).Direction, objInPayment.Transports(0).VesselName})

        ' A second outward leg, in each kind that reads outward legs.
        Dim strOutwardLeg As String = "<OutwardTransport>" & DataFile("Outward").Split({"<OutwardTransport>", "</Transport>"}, StringSplitOptions.None)(1)
        Dim intJob As Integer = 1
        For Each strKind As String In {"Outward:OUTDEC", "TranshipmentMovement:TNPDEC", "CertificateOfOrigin:COODEC"}
            ' A copy of the leg, renamed MV RIVER, is appended before </Transport>, giving two
            ' outward legs.
            Assert.True(Import(DataFile(strKind.Split(":"c)(0)).Replace("</Transport>", strOutwardLeg.Replace("MV OCEAN", "MV RIVER") & "</Transport>"), strError), strError)
            ' The InPayment import above took job 1, so the loop reloads jobs 2, 3 and 4.
            intJob += 1
            Dim lstVessels As New List(Of String)
            For Each objTransport As TradEPermit.UC.Transport In Reload(strKind.Split(":"c)(0), strKind.Split(":"c)(1), intJob, strCR).Transports
                If objTransport.Direction = "OU" Then lstVessels.Add(objTransport.VesselName)
            Next
            ' Both outward legs must be kept, in message order, rather than the second overwriting
            ' the first.
            Assert.Equal({"MV OCEAN", "MV RIVER"}, lstVessels)
        Next
    End Sub

    ''' <summary>Quantities, packs, weights and amounts sent without their unit or currency attribute.</summary>
    <Theory>
    <InlineData("InPayment", "IPTDEC")>
    <InlineData("InNonPayment", "INPDEC")>
    <InlineData("Outward", "OUTDEC")>
    <InlineData("TranshipmentMovement", "TNPDEC")>
    <InlineData("CertificateOfOrigin", "COODEC")>
    Public Sub QuantitiesWithoutAUnitAreRead(ByVal strKind As String, ByVal strCode As String)
        Dim strCR As String = NewAccount()
        Dim strError As String = ""
        ' The regex removes each space-prefixed unitCode or currencyID attribute whose value is
        ' made of word characters, leaving bare numbers.
        Assert.True(Import(Text.RegularExpressions.Regex.Replace(DataFile(strKind), " (unitCode|currencyID)=""\w+""", ""), strError), strError)

        Dim objDeclaration As TradEPermit.UC.Declaration = Reload(strKind, strCode, 1, strCR)
        ' The item quantity and the total gross weight must still read as 10 and 25.5 without
        ' their attributes.
        Assert.Equal({10.0, 25.5}, {objDeclaration.Items(0).ItemQuantity, objDeclaration.Summary.TotalGrossWeightValue})
    End Sub

    ''' <summary>A CASC product's additional identification followed by its end use, then a second identification.</summary>
    <Theory>
    <InlineData("InPayment", "IPTDEC")>
    <InlineData("InNonPayment", "INPDEC")>
    <InlineData("Outward", "OUTDEC")>
    <InlineData("TranshipmentMovement", "TNPDEC")>
    Public Sub EndUseDescriptionsAreStored(ByVal strKind As String, ByVal strCode As String)
        Dim strCR As String = NewAccount()
        Dim strError As String = ""
        ' An EndUseDescription sits between the two AdditionalCASCIdentification elements of one
        ' CASC product.
        Assert.True(Import(DataFile(strKind).Replace("<ShippingMarksInformation>", "<CASCProduct><CASCProductCode>CASC2</CASCProductCode>" &
                    "<AdditionalCASCIdentification><CASCCodeOne>A1</CASCCodeOne></AdditionalCASCIdentification><EndUseDescription><EndUseLine>Laboratory use</EndUseLine></EndUseDescription>" &
                    "<AdditionalCASCIdentification><CASCCodeOne>B1</CASCCodeOne></AdditionalCASCIdentification></CASCProduct><ShippingMarksInformation>"), strError), strError)

        Dim lstAdditionals As List(Of TradEPermit.UC.ItemCASCProductAdditional) = Reload(strKind, strCode, 1, strCR).Items(0).ItemCASCProducts.Last().ItemCASCProductAdditionals
        Assert.Equal(2, lstAdditionals.Count)
        ' The end use is stored on the identification just before it, so there are still only two
        ' rows and the second holds B1.
        Assert.Equal({"A1", "Laboratory use", "B1"}, {lstAdditionals(0).CASCCodeOne, lstAdditionals(0).EndUseDescription1, lstAdditionals(1).CASCCodeOne})
    End Sub

    <Fact>
    Public Sub CertificateOfOriginKeepsEachNameLine()
        Dim strCR As String = NewAccount()
        Dim strError As String = ""
        Dim strNames As String = "<PartyName><Name>Trading Pte Ltd</Name><Name>Sydney Branch</Name></PartyName>"
        ' The consignee and exporter names are each replaced with a two-line name, and a
        ' manufacturer party with the same name is added.
        Assert.True(Import(DataFile("CertificateOfOrigin") _
            .Replace("<PartyName><Name>Consignee Pty Ltd</Name></PartyName>", strNames) _
            .Replace("<PartyName><Name>Exporter Pte Ltd</Name></PartyName>", strNames) _
            .Replace("</Party>", "<ManufacturerParty><PartyDetail>" & strNames & "</PartyDetail></ManufacturerParty></Party>"), strError), strError)

        Dim objCertificate As TradEPermit.UC.Declaration = Reload("CertificateOfOrigin", "COODEC", 1, strCR)
        For Each strType As String In {"CN", "EX", "MF"}
            ' Each of CN, EX and MF must keep both lines, not just the first.
            Assert.Equal({"Trading Pte Ltd", "Sydney Branch"}, {Party(objCertificate, strType).PartyName1, Party(objCertificate, strType).PartyName2})
        Next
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
        ' The fifth import comes after 500, the range end, so it is refused and stores nothing.
        Assert.False(Import(DataFile("InPayment"), strError))
        Assert.Equal("Invalid Job Number. Please check User Profile.", strError)
        ' This gives four stored jobs: 0001 and 0002 from the first day's numbering, then 0499 and
        ' 0500 after the restart.
        Assert.Equal({mstrToday & "0001", mstrToday & "0002", mstrToday & "0499", mstrToday & "0500"}, JobNumbers(strCR))
    End Sub

    <Fact>
    Public Sub AJobNumberAlreadyStoredIsRefused()
        Dim strCR As String = NewAccount()
        Dim strError As String = ""
        Assert.True(Import(DataFile("InPayment"), strError), strError)
        ' Only the date changes, so the restart begins at 1 again and collides with the stored job
        ' 0001.
        DBHelper.ExecuteNonQuery("UPDATE ttec_sequence_number SET Permit_Sequence_Date = @p0 WHERE Company_CR_Number = @p1", Date.Today.AddDays(-1), strCR)
        Assert.False(Import(DataFile("InPayment"), strError))
        Assert.Equal("Job Number " & mstrToday & "0001 is already exists in system.", strError)
        ' The refused import adds no row.
        Assert.Equal(1, JobNumbers(strCR).Count)
    End Sub

    <Fact>
    Public Sub MalformedMessagesAreRefusedWithTheirReason()
        Dim strCR As String = NewAccount()
        Dim strError As String = ""
        ' A date that cannot be parsed gives an error naming the job number, the field and then
        ' the reason.
        Assert.False(Import(DataFile("InPayment").Replace("<ArrivalDate>20240304", "<ArrivalDate>4 March"), strError))
        Assert.StartsWith("JobNumber:" & mstrToday & "0001; Field:ArrivalDate; Error:", strError)
        ' A message without a TransactionSet element is refused with a fixed message.
        Assert.False(Import("<TradeNetMessage><InPayment/></TradeNetMessage>", strError))
        Assert.Equal("No TransactionSet in the message.", strError)
        ' Truncated XML cannot be parsed. Only a non-empty error is checked, since the parser
        ' supplies the wording.
        Assert.False(Import("<TradeNetMessage><TransactionSet>", strError))
        Assert.NotEqual("", strError)
        ' None of the three refused messages left a stored job for the account.
        Assert.Empty(JobNumbers(strCR))

        ' This second account is now the one logged in, and it names no range, so the import below
        ' finds none.
        NewAccount("")
        Assert.False(Import(DataFile("InPayment"), strError))
        Assert.Equal("No sequence number range assigned to this account. Please check Account Configuration.", strError)
    End Sub

    <Fact>
    Public Sub GetPermitsImportsTheWaitingFilesZipsThemAndKeepsARefusedOne()
        Dim strCR As String = NewAccount()
        ' Pending files are read from TransactionAdapterService\Data under the program directory.
        ' The Archive folder is cleared first so that exactly one archive zip exists afterwards.
        Dim strDataDir As String = Path.Combine(CalnoRix.Utilities.CalnoRixRegReader.ProgramDirectory(), "TransactionAdapterService", "Data")
        Dim strArchiveDir As String = Path.Combine(CalnoRix.Utilities.CalnoRixRegReader.ProgramDirectory(), "TransactionAdapterService", "Archive")
        If Directory.Exists(strArchiveDir) Then Directory.Delete(strArchiveDir, True)
        Directory.CreateDirectory(strDataDir)
        For Each strKind As String In {"InPayment", "InNonPayment", "Outward", "TranshipmentMovement", "CertificateOfOrigin"}
            File.WriteAllText(Path.Combine(strDataDir, strKind & ".xml"), DataFile(strKind))
        Next
        ' This file has a date that cannot be parsed; it must be refused and left in place.
        File.WriteAllText(Path.Combine(strDataDir, "Refused.xml"), DataFile("InPayment").Replace("<ArrivalDate>20240304", "<ArrivalDate>4 March"))

        ' Tools, Get Permits, as the user picks it from the main window.
        Using frmHome As New frmMain, objAnswer As New DialogAnswer
            ' The status bar's CR number and user ID panels are filled with the test account, as
            ' they would be after a login.
            Dim tsMain As System.Windows.Forms.ToolStrip = frmHome.Controls.Find("sbarTradEConnect", True)(0)
            tsMain.Items("sbarPanCRNumber").Text = strCR
            tsMain.Items("sbarPanUserID").Text = strCR
            ' The menu handler is private, so it is called through reflection with no sender, as a
            ' click would call it.
            GetType(frmMain).GetMethod("GetPermitsToolStripMenuItem_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frmHome, {Nothing, EventArgs.Empty})
        End Using

        Dim lstTypes As New List(Of String)
        For Each drRow As DataRow In New pnlDataAdapterExplorer().LoadTradeNetMessages().Rows
            lstTypes.Add(CStr(drRow(2)))
        Next
        lstTypes.Sort()
        ' Sorting removes any dependence on file processing order. One message of each of the five
        ' kinds is expected, and the refused file adds none.
        Assert.Equal({"COODEC", "INPDEC", "IPTDEC", "OUTDEC", "TNPDEC"}, lstTypes)
        ' Only the refused file stays in Data; each imported file is removed from it.
        Assert.Equal({Path.Combine(strDataDir, "Refused.xml")}, Directory.GetFiles(strDataDir))
        ' Single fails if zero or several archives match, which is why the Archive folder was
        ' cleared at the start.
        Using objZip As System.IO.Compression.ZipArchive = System.IO.Compression.ZipFile.OpenRead(Directory.GetFiles(strArchiveDir, "ArchiveData.*.zip").Single())
            ' The archive holds five entries, one for each imported file.
            Assert.Equal(5, objZip.Entries.Count)
        End Using
        ' Removing the refused file leaves Data empty for later runs.
        File.Delete(Path.Combine(strDataDir, "Refused.xml"))
    End Sub
End Class
