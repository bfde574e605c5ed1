Imports System.Xml
Imports CalnoRix.Utilities
Imports System.Data.SqlClient
Imports TradEConnect.TradEConnectDC

Partial Public Class CalnorixDataAdapter

    ''' <summary>
    ''' Fills objOutward in place from the nodes in xmlBase2, of which only elements named
    ''' Outward are parsed. It then stamps the message fields, saves, and writes an audit entry.
    ''' It returns True only when all of that completes. Otherwise it returns False and sets
    ''' vstrErrorMessage to the job number, the last field name and the exception text. Job
    ''' number, CR number and user ID are copied onto every row created. The counters that index
    ''' lists assume each list in objOutward starts empty and one Outward element is processed.
    ''' </summary>
    Private Function saveOutward(ByRef objOutward As TradEPermit.UC.Outward, ByVal strPermitId As String, _
                            ByVal strUserID As String, ByVal strJobNumber As String, ByVal strCRNumber As String, _
                            ByVal strRecipientID As String, ByVal xmlBase2 As Xml.XmlNodeList, _
                            ByRef vstrErrorMessage As String) As Boolean

        ' This is declared outside the Try so the catch can report the last element name. If
        ' the failure happens before any element is read, it is Nothing and concatenates as
        ' empty text.
        Dim strFieldname As String
        ' These counters act as list indexes and limits. intPos1 indexes items, and intPos2
        ' indexes the current entry of whichever list a section fills. intPos3 and intPos4
        ' count sub-elements within a section. intPos5 counts supporting documents, intPos7
        ' counts licences and intPos8 numbers remarks and processing codes. An index must
        ' equal the number of entries already in its list, or the writes land on an earlier
        ' entry.
        Dim intPos1 As Integer = 0, intPos2 As Integer = 0, intPos3 As Integer = 0, intPos4 As Integer = 0, _
        intPos5 As Integer = 0, intPos6 As Integer = 0, intPos7 As Integer = 0, intPos8 As Integer = 0

        ' These assignments restate the starting values, so every counter is known before the
        ' first node is read. intPos7 is the one counter that starts at 1 rather than 0, and the
        ' Licence branch numbers and limits its rows from that starting point.
        intPos8 = 0
        intPos7 = 1
        intPos6 = 0
        intPos5 = 0
        intPos4 = 0
        intPos3 = 0
        intPos2 = 0
        intPos1 = 0
        ' intPos9 numbers GoodsDescription rows within the current item and is zeroed after
        ' each item.
        Dim intPos9 As Integer = 0

        ' Everything from the first node read to the audit write runs inside this one Try. An
        ' exception at any depth skips the remaining elements, the header stamping, Save and the
        ' audit entry, and control goes straight to the catch. objOutward is filled in place, so
        ' the caller keeps whatever rows were added before the exception. For example, a bad
        ' quantity in the third Item leaves two complete items and one partial item in Items, and
        ' none of them is saved.
        Try

            ' These node-list variables are shared by every section rather than declared per loop.
            ' Each For Each takes its list once, when the loop starts. Reassigning a variable such
            ' as xmlBase6 inside a deeper loop therefore does not change which nodes the enclosing
            ' loop walks.
            Dim xmlBase4 As Xml.XmlNodeList, xmlBase5 As Xml.XmlNodeList
            Dim xmlBase6 As Xml.XmlNodeList, xmlBase7 As Xml.XmlNodeList
            ' objParty is reused for every party element. Each party branch creates a fresh Party
            ' at its start and adds it to Parties at its end, so no data carries over from one
            ' party to the next.
            Dim objParty As TradEPermit.UC.Party, xmlBase8 As Xml.XmlNodeList
            ' The report object is created only after Save has returned, so a failure during
            ' parsing or saving never writes an audit entry.
            Dim rptReports As CalnoRix.Reports.Reports

            ' Each node in the caller's list is examined in order. Names are compared exactly and
            ' case-sensitively against XmlNode.Name, which includes any namespace prefix. An
            ' element written as a prefixed Outward therefore does not match and is skipped like
            ' any other unknown element.
            For Each objXMLNode1 As Xml.XmlNode In xmlBase2

                ' The child list is captured before the name checks. For a text node it is simply
                ' an empty list and is never used.
                xmlBase4 = objXMLNode1.ChildNodes

                ' Only nodes with a non-empty name go on to the checks below, and anything else is
                ' passed over without touching the counters.
                If objXMLNode1.Name.Length > 0 Then

                    ' strFieldname is overwritten at every nesting level below. At any moment it
                    ' holds the name of the most recently visited node, whichever level that was,
                    ' and the catch relies on this to name the place where parsing stopped.
                    strFieldname = objXMLNode1.Name

                    ' Text nodes report the name "#text", and skipping them keeps stray
                    ' character data from being treated as a field.
                    If strFieldname = "#text" Then

                    Else
                        ' Only Outward elements are parsed, and any other element at this
                        ' level is passed over.
                        If strFieldname = "Outward" Then

                            ' The direct children of Outward are sent by name to one of nine
                            ' section handlers: Header, Certificate, Cargo, Transport, Party,
                            ' Licence, SupportingDocumentReference, Item and Summary. A child with
                            ' any other name falls through every test and changes nothing. That
                            ' includes comment and whitespace nodes, whose reserved names never
                            ' match. Sections may appear in any order and may repeat.
                            For Each objXMLNode2 As Xml.XmlNode In xmlBase4
                                ' xmlBase5 holds the children of the current section, and every
                                ' section handler iterates it.
                                xmlBase5 = objXMLNode2.ChildNodes
                                strFieldname = objXMLNode2.Name

                                If strFieldname = "#text" Then

                                ElseIf strFieldname = "Header" Then

                                    ' Most Header children copy their trimmed text into a Header
                                    ' property, so a repeated element overwrites the earlier
                                    ' value. Only Remarks, CustomsProcedureCodeInformation,
                                    ' CertificateAdditionalInformation and AdditionalRecipientID
                                    ' gather several values.
                                    For Each objXMLNode3 As Xml.XmlNode In xmlBase5
                                        xmlBase6 = objXMLNode3.ChildNodes
                                        strFieldname = objXMLNode3.Name
                                        ' This runs for every child of Header before the child
                                        ' is matched, so DeclarantID already holds
                                        ' strRecipientID by the time IssuingAuthorityID is
                                        ' reached. The IssuingAuthorityID branch below
                                        ' therefore takes effect only when strRecipientID is
                                        ' empty or Nothing, because Len of Nothing is 0.
                                        ' DeclarantID is assigned again from the same
                                        ' parameter after parsing, so its final value never
                                        ' comes from the XML.
                                        objOutward.Header.DeclarantID = strRecipientID

                                        If strFieldname = "#text" Then

                                        Else
                                            If strFieldname = "MessageReference" Then

                                                objOutward.Header.MessageReference = objXMLNode3.InnerText.Trim

                                            ElseIf strFieldname = "UniqueReferenceNumber" Then

                                                ' UniqueReferenceNumber is a container. Its ID, Date
                                                ' and SequenceNumeric children are copied into the
                                                ' three UCR header fields as trimmed text, and any
                                                ' other child is ignored.
                                                For Each objXMLNode4 As Xml.XmlNode In xmlBase6

                                                    xmlBase7 = objXMLNode4.ChildNodes
                                                    strFieldname = objXMLNode4.Name

                                                    If strFieldname = "#text" Then

                                                    ElseIf strFieldname = "ID" Then

                                                        objOutward.Header.UCRID = objXMLNode4.InnerText.Trim

                                                    ElseIf strFieldname = "Date" Then

                                                        ' Unlike SubmissionDatetime and the other dates in
                                                        ' this method, the UCR date is not split into year,
                                                        ' month and day here.
                                                        objOutward.Header.UCRDate = objXMLNode4.InnerText.Trim

                                                    ElseIf strFieldname = "SequenceNumeric" Then

                                                        objOutward.Header.UCRSequence = objXMLNode4.InnerText.Trim

                                                    End If

                                                Next

                                            ElseIf strFieldname = "IssuingAuthorityID" Then

                                                ' This guard depends on the DeclarantID set at the
                                                ' top of this loop. The XML issuing authority is
                                                ' kept only when the caller passed an empty
                                                ' recipient ID. With a non-empty strRecipientID the
                                                ' element is passed over, and IssuingAuthorityID
                                                ' keeps whatever value objOutward already had.
                                                If Len(objOutward.Header.DeclarantID) <= 0 Then
                                                    objOutward.Header.IssuingAuthorityID = objXMLNode3.InnerText.Trim
                                                End If

                                            ElseIf strFieldname = "CommonAccessReference" Then

                                                ' Both message types are replaced by "OUTDEC" after
                                                ' parsing, so the text of this element does not
                                                ' reach the saved permit.
                                                objOutward.TradeNetMessage.MessageType = objXMLNode3.InnerText.Trim

                                                objOutward.Header.MessageType = objXMLNode3.InnerText.Trim

                                            ElseIf strFieldname = "DeclarationType" Then

                                                objOutward.Header.DeclarationType = objXMLNode3.InnerText.Trim

                                            ElseIf strFieldname = "ApplicationType" Then

                                                ' Element order matters here. ApplicationType is
                                                ' stored only while DeclarationType is still empty.
                                                ' If DeclarationType comes first with text,
                                                ' ApplicationType is dropped. If ApplicationType
                                                ' comes first, both are kept. A DeclarationType
                                                ' element with empty text does not block it.
                                                If Len(objOutward.Header.DeclarationType) <= 0 Then
                                                    objOutward.Header.ApplicationType = objXMLNode3.InnerText.Trim
                                                End If

                                            ElseIf strFieldname = "DeclarationIndicator" Then

                                                ' Convert.ToBoolean accepts "true" or "false" in any
                                                ' letter case. It throws FormatException on "1", "0"
                                                ' or empty text, and that ends the whole parse
                                                ' through the catch.
                                                objOutward.Header.DeclarationIndicator = Convert.ToBoolean(objXMLNode3.InnerText.Trim)

                                            ElseIf strFieldname = "PreviousPermitNumber" Then

                                                objOutward.Header.PreviousPermitNumber = objXMLNode3.InnerText.Trim

                                            ElseIf strFieldname = "Remarks" Then

                                                ' Only children named FreeText become remarks. This
                                                ' loop needs no separate text-node test, because the
                                                ' name check alone passes over text, comment and any
                                                ' other child.
                                                For Each objXMLNode4 As Xml.XmlNode In xmlBase6

                                                    strFieldname = objXMLNode4.Name

                                                    If strFieldname = "FreeText" Then

                                                        ' Every FreeText child becomes its own HeaderRemarks
                                                        ' row, numbered 1, 2 and so on in document order
                                                        ' within this Remarks element. Count - 1 always
                                                        ' addresses the row just added, whatever the
                                                        ' counters hold. The number of remarks has no upper
                                                        ' limit.
                                                        objOutward.HeaderRemarks.Add(New TradEPermit.UC.HeaderRemarks())
                                                        objOutward.HeaderRemarks(objOutward.HeaderRemarks.Count - 1).JobNumber = strJobNumber
                                                        objOutward.HeaderRemarks(objOutward.HeaderRemarks.Count - 1).CRNumber = strCRNumber
                                                        objOutward.HeaderRemarks(objOutward.HeaderRemarks.Count - 1).UserID = strUserID
                                                        objOutward.HeaderRemarks(objOutward.HeaderRemarks.Count - 1).Remarks = objXMLNode4.InnerText.Trim
                                                        ' The numbering needs intPos8 to be zero when this
                                                        ' Remarks element starts. It is zero at the start of
                                                        ' the method, and it is zeroed after each
                                                        ' CustomsProcedureCodeInformation block, after each
                                                        ' Remarks block and at the end of the Header.
                                                        objOutward.HeaderRemarks(objOutward.HeaderRemarks.Count - 1).SequenceNumber = intPos8 + 1
                                                        intPos8 = intPos8 + 1

                                                    End If

                                                Next
                                                ' This zeroes intPos8 so that a further Remarks
                                                ' element numbers its rows from 1 again.
                                                intPos8 = 0

                                            ElseIf strFieldname = "CertificateAdditionalInformation" Then

                                                ' Five slots are filled, each value going into the
                                                ' first one still empty. intPos3 counts every
                                                ' element seen, so only the first five elements are
                                                ' looked at, even if some were empty. Worked: texts
                                                ' "A", "", "B" give Information1 "A" and
                                                ' Information2 "B", with the counter at 3.
                                                If intPos3 < 5 Then
                                                    If Len(objOutward.Header.CertificateAdditionalInformation1) <= 0 Then
                                                        objOutward.Header.CertificateAdditionalInformation1 = objXMLNode3.InnerText.Trim
                                                    ElseIf Len(objOutward.Header.CertificateAdditionalInformation2) <= 0 Then
                                                        objOutward.Header.CertificateAdditionalInformation2 = objXMLNode3.InnerText.Trim
                                                    ElseIf Len(objOutward.Header.CertificateAdditionalInformation3) <= 0 Then
                                                        objOutward.Header.CertificateAdditionalInformation3 = objXMLNode3.InnerText.Trim
                                                    ElseIf Len(objOutward.Header.CertificateAdditionalInformation4) <= 0 Then
                                                        objOutward.Header.CertificateAdditionalInformation4 = objXMLNode3.InnerText.Trim
                                                    ElseIf Len(objOutward.Header.CertificateAdditionalInformation5) <= 0 Then
                                                        objOutward.Header.CertificateAdditionalInformation5 = objXMLNode3.InnerText.Trim
                                                    End If

                                                    ' The counter sits inside the guard, so once five
                                                    ' elements have been seen it stops moving and every
                                                    ' later CertificateAdditionalInformation is ignored.
                                                    ' intPos3 is not zeroed at the end of the Header. A
                                                    ' second Header element in the same Outward can
                                                    ' therefore find it above zero, unless a section in
                                                    ' between zeroed it.
                                                    intPos3 = intPos3 + 1
                                                End If

                                            ElseIf strFieldname = "AdditionalRecipientID" Then

                                                ' Three slots are filled, each value going into the
                                                ' first one still empty, and a fourth value is
                                                ' dropped. An element with empty text leaves its
                                                ' slot open for the next one.
                                                If Len(objOutward.Header.AdditionalRecipientID1) <= 0 Then
                                                    objOutward.Header.AdditionalRecipientID1 = objXMLNode3.InnerText.Trim
                                                ElseIf Len(objOutward.Header.AdditionalRecipientID2) <= 0 Then
                                                    objOutward.Header.AdditionalRecipientID2 = objXMLNode3.InnerText.Trim
                                                ElseIf Len(objOutward.Header.AdditionalRecipientID3) <= 0 Then
                                                    objOutward.Header.AdditionalRecipientID3 = objXMLNode3.InnerText.Trim
                                                End If

                                            ElseIf strFieldname = "BankerGuaranteeCode" Then

                                                objOutward.Header.BankerGuaranteeCode = objXMLNode3.InnerText.Trim

                                            ElseIf strFieldname = "CustomsProcedureCodeInformation" Then

                                                ' A new procedure-code row is added for each
                                                ' CustomsProcedureCodeInformation element before its
                                                ' children are read. intPos2 serves as its index. It
                                                ' is zero when the Header starts, because every
                                                ' earlier section that uses it zeroes it on exit.
                                                objOutward.HeaderCustomsProcedureCodes.Add(New TradEPermit.UC.HeaderCustomsProcedureCode())

                                                For Each objXMLNode4 As Xml.XmlNode In xmlBase6
                                                    strFieldname = objXMLNode4.Name

                                                    If strFieldname = "#text" Then

                                                    Else
                                                        ' The keys and the position-based SequenceNumber are
                                                        ' written again on every non-text child, with the
                                                        ' same values each time. Worked: the second
                                                        ' CustomsProcedureCodeInformation in a Header runs
                                                        ' with intPos2 = 1, so its row gets SequenceNumber
                                                        ' 2.
                                                        objOutward.HeaderCustomsProcedureCodes(intPos2).JobNumber = strJobNumber
                                                        objOutward.HeaderCustomsProcedureCodes(intPos2).CRNumber = strCRNumber
                                                        objOutward.HeaderCustomsProcedureCodes(intPos2).UserID = strUserID
                                                        objOutward.HeaderCustomsProcedureCodes(intPos2).SequenceNumber = intPos2 + 1

                                                        If strFieldname = "CustomsProcedureCode" Then

                                                            objOutward.HeaderCustomsProcedureCodes(intPos2).CustomsProcedureCode = objXMLNode4.InnerText.Trim

                                                        ElseIf strFieldname = "CPCProcessingCode" Then

                                                            ' Each CPCProcessingCode adds a row that carries the
                                                            ' enclosing procedure code's SequenceNumber, which
                                                            ' links it back to that code.
                                                            objOutward.HeaderCustomsProcedureCodes(intPos2).HeaderCustomsProcessingCodes.Add(New TradEPermit.UC.HeaderCustomsProcessingCode())

                                                            ' intPos8 indexes the processing-code row just added
                                                            ' under this procedure code. It is zeroed after
                                                            ' every procedure-code block, so it equals the
                                                            ' number of processing-code rows already in this
                                                            ' procedure code's list.
                                                            objOutward.HeaderCustomsProcedureCodes(intPos2).HeaderCustomsProcessingCodes(intPos8).JobNumber = strJobNumber
                                                            objOutward.HeaderCustomsProcedureCodes(intPos2).HeaderCustomsProcessingCodes(intPos8).CRNumber = strCRNumber
                                                            objOutward.HeaderCustomsProcedureCodes(intPos2).HeaderCustomsProcessingCodes(intPos8).UserID = strUserID
                                                            objOutward.HeaderCustomsProcedureCodes(intPos2).HeaderCustomsProcessingCodes(intPos8).SequenceNumber = objOutward.HeaderCustomsProcedureCodes(intPos2).SequenceNumber
                                                            ' Worked: a second CustomsProcedureCodeInformation
                                                            ' holding two CPCProcessingCode children produces
                                                            ' two processing rows. Both carry SequenceNumber 2,
                                                            ' and their AdditionalSequenceNumber values are 1
                                                            ' and 2.
                                                            objOutward.HeaderCustomsProcedureCodes(intPos2).HeaderCustomsProcessingCodes(intPos8).AdditionalSequenceNumber = intPos8 + 1

                                                            ' For Each over an XmlNode enumerates its child
                                                            ' nodes, the same as iterating its ChildNodes.
                                                            For Each objXMLNode5 As Xml.XmlNode In objXMLNode4
                                                                strFieldname = objXMLNode5.Name

                                                                If strFieldname = "#text" Then

                                                                Else
                                                                    If strFieldname = "ProcessingCodeOne" Then

                                                                        objOutward.HeaderCustomsProcedureCodes(intPos2).HeaderCustomsProcessingCodes(intPos8).ProcessingCodeOne = objXMLNode5.InnerText.Trim

                                                                    ElseIf strFieldname = "ProcessingCodeTwo" Then

                                                                        objOutward.HeaderCustomsProcedureCodes(intPos2).HeaderCustomsProcessingCodes(intPos8).ProcessingCodeTwo = objXMLNode5.InnerText.Trim

                                                                    ElseIf strFieldname = "ProcessingCodeThree" Then

                                                                        objOutward.HeaderCustomsProcedureCodes(intPos2).HeaderCustomsProcessingCodes(intPos8).ProcessingCodeThree = objXMLNode5.InnerText.Trim

                                                                    End If
                                                                End If
                                                            Next

                                                            ' The processing-code counter moves only after a
                                                            ' CPCProcessingCode has been fully read, which keeps
                                                            ' it equal to the row count for the next Add.
                                                            intPos8 = intPos8 + 1

                                                        End If

                                                    End If

                                                Next

                                                ' Advancing intPos2 after the whole block keeps it
                                                ' equal to the number of procedure-code rows.
                                                ' Zeroing intPos8 restarts the processing-code
                                                ' numbering at 1 for the next procedure code.
                                                intPos2 = intPos2 + 1
                                                intPos8 = 0

                                            ElseIf strFieldname = "SubmissionDatetime" Then

                                                ' The text must start with 14 digits laid out as
                                                ' yyyyMMddHHmmss, and characters after the 14th are
                                                ' ignored. Shorter text makes Substring throw
                                                ' ArgumentOutOfRangeException, and non-digits give
                                                ' FormatException. A month of 13 or an hour of 24
                                                ' makes the Date constructor throw. The result is
                                                ' marked DateTimeKind.Local with no offset applied.
                                                objOutward.Header.SubmissionDatetime = New Date(Convert.ToInt32(objXMLNode3.InnerText.Trim.Substring(0, 4)), _
                                                    Convert.ToInt32(objXMLNode3.InnerText.Trim.Substring(4, 2)), Convert.ToInt32(objXMLNode3.InnerText.Trim.Substring(6, 2)), _
                                                    Convert.ToInt32(objXMLNode3.InnerText.Trim.Substring(8, 2)), Convert.ToInt32(objXMLNode3.InnerText.Trim.Substring(10, 2)), _
                                                    Convert.ToInt32(objXMLNode3.InnerText.Trim.Substring(12, 2)), DateTimeKind.Local)

                                            End If

                                        End If

                                    Next
                                    ' The Header exits with both counters at zero, so the next
                                    ' section indexes its own list from 0. intPos3 is left as it
                                    ' is here.
                                    intPos2 = 0
                                    intPos8 = 0

                                ElseIf strFieldname = "Certificate" Then
                                    ' These counters live for one Certificate element and
                                    ' number ADD and TRA rows separately.
                                    Dim intCertificateDetail As Integer = 0
                                    Dim intTransportCount As Integer = 0

                                    ' Certificate children fill the single Certificate object.
                                    ' Only CertificateDetail, AdditionalCertificateDetails and
                                    ' TransportDetails add rows to lists, and every other
                                    ' recognised child overwrites a scalar field.
                                    For Each objXMLNode3 As Xml.XmlNode In xmlBase5
                                        xmlBase6 = objXMLNode3.ChildNodes
                                        strFieldname = objXMLNode3.Name

                                        If strFieldname = "#text" Then

                                        Else
                                            If strFieldname = "ApplicationProductType" Then

                                                objOutward.Certificate.ApplicationProductType = objXMLNode3.InnerText.Trim
                                                ' The certificate's job, CR and user keys are filled
                                                ' only when ApplicationProductType is present. A
                                                ' Certificate block without it leaves them as they
                                                ' were.
                                                objOutward.Certificate.JobNumber = strJobNumber
                                                objOutward.Certificate.CRNumber = strCRNumber
                                                objOutward.Certificate.UserID = strUserID

                                            ElseIf strFieldname = "EntryYear" Then

                                                ' The year is parsed as an integer, so empty or
                                                ' non-numeric text throws and ends the parse.
                                                objOutward.Certificate.EntryYear = Convert.ToInt32(objXMLNode3.InnerText.Trim)

                                            ElseIf strFieldname = "GSPDonorCountry" Then

                                                objOutward.Certificate.GSPDonorCountry = objXMLNode3.InnerText.Trim

                                            ElseIf strFieldname = "CertificateDetail" Then

                                                ' At most two CertificateDetail elements are read
                                                ' per Certificate, and a third or later one is
                                                ' skipped entirely. intPos2 is zero on entry and is
                                                ' zeroed again after this Certificate, so the limit
                                                ' of two applies to each Certificate element.
                                                If intPos2 < 2 Then

                                                    objOutward.Certificate.CertificateDetails.Add(New TradEPermit.UC.CertificateDetails())

                                                    ' The detail row gets its job, CR and user keys at
                                                    ' once. Its SequenceNumber comes only from a
                                                    ' SequenceNumeric child, so a detail without one
                                                    ' keeps whatever number a new CertificateDetails
                                                    ' starts with.
                                                    objOutward.Certificate.CertificateDetails(intPos2).JobNumber = strJobNumber
                                                    objOutward.Certificate.CertificateDetails(intPos2).CRNumber = strCRNumber
                                                    objOutward.Certificate.CertificateDetails(intPos2).UserID = strUserID

                                                    For Each objXMLNode4 As Xml.XmlNode In xmlBase6
                                                        strFieldname = objXMLNode4.Name

                                                        If strFieldname = "#text" Then

                                                        Else
                                                            If strFieldname = "SequenceNumeric" Then

                                                                ' Convert.ToInt32 throws FormatException on empty or
                                                                ' non-integer text. It throws OverflowException on a
                                                                ' value outside the Int32 range, such as 3000000000.
                                                                ' Either ends the parse with SequenceNumeric
                                                                ' reported as the field.
                                                                objOutward.Certificate.CertificateDetails(intPos2).SequenceNumber = Convert.ToInt32(objXMLNode4.InnerText.Trim)

                                                            ElseIf strFieldname = "CertificateType" Then

                                                                objOutward.Certificate.CertificateDetails(intPos2).CertificateType = objXMLNode4.InnerText.Trim

                                                            ElseIf strFieldname = "CopiesNumeric" Then

                                                                ' The copy count is parsed the same way as the
                                                                ' sequence number, so the same kinds of text throw.
                                                                objOutward.Certificate.CertificateDetails(intPos2).CopiesNumeric = Convert.ToInt32(objXMLNode4.InnerText.Trim)

                                                            End If
                                                        End If

                                                    Next

                                                    ' intPos2 advances only for a stored detail, so it
                                                    ' stays equal to the number of CertificateDetails
                                                    ' rows added by this Certificate.
                                                    intPos2 = intPos2 + 1

                                                Else

                                                End If

                                            ElseIf strFieldname = "PreferenceContentPercent" Then

                                                ' The percent is parsed as an integer, so fractional
                                                ' text throws.
                                                objOutward.Certificate.PreferenceContentPercent = Convert.ToInt32(objXMLNode3.InnerText.Trim)

                                            ElseIf strFieldname = "CurrencyCode" Then

                                                objOutward.Certificate.CurrencyCode = objXMLNode3.InnerText.Trim

                                            ElseIf strFieldname = "AdditionalCertificateDetails" Then

                                                ' At most five ADD rows are stored per Certificate
                                                ' element, and a sixth AdditionalCertificateDetails
                                                ' is ignored. TRA rows have their own limit of five,
                                                ' counted by intTransportCount, so one Certificate
                                                ' element can add up to ten rows to the shared list.
                                                If intCertificateDetail < 5 Then

                                                    ' ADD and TRA rows share CertificateDetailsOthers.
                                                    ' Count - 1 always targets the row just added, and
                                                    ' each type has its own sequence counter, so
                                                    ' DetailsType plus SequenceNumber identify a row.
                                                    ' Worked: ADD, TRA, ADD give ADD/1, TRA/1 and ADD/2.
                                                    objOutward.Certificate.CertificateDetailsOthers.Add(New TradEPermit.UC.CertificateDetailsOthers())
                                                    objOutward.Certificate.CertificateDetailsOthers(objOutward.Certificate.CertificateDetailsOthers.Count - 1).JobNumber = strJobNumber
                                                    objOutward.Certificate.CertificateDetailsOthers(objOutward.Certificate.CertificateDetailsOthers.Count - 1).CRNumber = strCRNumber
                                                    objOutward.Certificate.CertificateDetailsOthers(objOutward.Certificate.CertificateDetailsOthers.Count - 1).UserID = strUserID
                                                    objOutward.Certificate.CertificateDetailsOthers(objOutward.Certificate.CertificateDetailsOthers.Count - 1).SequenceNumber = intCertificateDetail + 1
                                                    objOutward.Certificate.CertificateDetailsOthers(objOutward.Certificate.CertificateDetailsOthers.Count - 1).DetailsItem = objXMLNode3.InnerText.Trim
                                                    objOutward.Certificate.CertificateDetailsOthers(objOutward.Certificate.CertificateDetailsOthers.Count - 1).DetailsType = "ADD"
                                                    intCertificateDetail = intCertificateDetail + 1
                                                Else

                                                End If

                                            ElseIf strFieldname = "TransportDetails" Then

                                                If intTransportCount < 5 Then

                                                    objOutward.Certificate.CertificateDetailsOthers.Add(New TradEPermit.UC.CertificateDetailsOthers())
                                                    objOutward.Certificate.CertificateDetailsOthers(objOutward.Certificate.CertificateDetailsOthers.Count - 1).JobNumber = strJobNumber
                                                    objOutward.Certificate.CertificateDetailsOthers(objOutward.Certificate.CertificateDetailsOthers.Count - 1).CRNumber = strCRNumber
                                                    objOutward.Certificate.CertificateDetailsOthers(objOutward.Certificate.CertificateDetailsOthers.Count - 1).UserID = strUserID
                                                    ' The transport rows are numbered by
                                                    ' intTransportCount, independently of the ADD rows
                                                    ' in the same list.
                                                    objOutward.Certificate.CertificateDetailsOthers(objOutward.Certificate.CertificateDetailsOthers.Count - 1).SequenceNumber = intTransportCount + 1
                                                    objOutward.Certificate.CertificateDetailsOthers(objOutward.Certificate.CertificateDetailsOthers.Count - 1).DetailsItem = objXMLNode3.InnerText.Trim
                                                    objOutward.Certificate.CertificateDetailsOthers(objOutward.Certificate.CertificateDetailsOthers.Count - 1).DetailsType = "TRA"

                                                    intTransportCount = intTransportCount + 1
                                                Else

                                                End If

                                            End If

                                            ' Every non-text child of Certificate zeroes intPos3
                                            ' and intPos4. After a Certificate block that holds
                                            ' any element, both are zero for the Header and Item
                                            ' sections that count with them.
                                            intPos3 = 0
                                            intPos4 = 0

                                        End If

                                    Next
                                    ' Zeroing intPos2 on exit lets the next list-building section
                                    ' index from 0. It also resets the two-detail limit for a
                                    ' later Certificate element.
                                    intPos2 = 0

                                ElseIf strFieldname = "Cargo" Then

                                    ' Cargo children set scalar fields on the single Cargo object.
                                    ' The exception is TransportEquipment, which adds rows to
                                    ' CargoTransportEquipments.
                                    For Each objXMLNode3 As Xml.XmlNode In xmlBase5
                                        xmlBase6 = objXMLNode3.ChildNodes
                                        strFieldname = objXMLNode3.Name

                                        If strFieldname = "#text" Then

                                        Else
                                            If strFieldname = "CargoPackingType" Then

                                                objOutward.Cargo.CargoPackingType = objXMLNode3.InnerText.Trim

                                            ElseIf strFieldname = "ReleaseLocation" Then

                                                ' Release, receipt and storage locations are
                                                ' containers. Their LocationCode and LocationName
                                                ' children go into matching Cargo fields, and a
                                                ' repeated child overwrites the earlier value. Other
                                                ' children are ignored.
                                                For Each objXMLNode4 As Xml.XmlNode In xmlBase6
                                                    xmlBase7 = objXMLNode4.ChildNodes
                                                    strFieldname = objXMLNode4.Name

                                                    If strFieldname = "#text" Then

                                                    Else
                                                        If strFieldname = "LocationCode" Then

                                                            objOutward.Cargo.ReleaseLocationCode = objXMLNode4.InnerText.Trim

                                                        ElseIf strFieldname = "LocationName" Then

                                                            ' LocationName goes into the name-and-address field.
                                                            objOutward.Cargo.ReleaseLocationNameAddress = objXMLNode4.InnerText.Trim

                                                        End If
                                                    End If

                                                Next

                                            ElseIf strFieldname = "ReceiptLocation" Then

                                                For Each objXMLNode4 As Xml.XmlNode In xmlBase6
                                                    xmlBase7 = objXMLNode4.ChildNodes
                                                    strFieldname = objXMLNode4.Name

                                                    If strFieldname = "#text" Then

                                                    Else
                                                        If strFieldname = "LocationCode" Then

                                                            objOutward.Cargo.ReceiptLocationCode = objXMLNode4.InnerText.Trim

                                                        ElseIf strFieldname = "LocationName" Then

                                                            objOutward.Cargo.ReceiptLocationNameAddress = objXMLNode4.InnerText.Trim

                                                        End If
                                                    End If

                                                Next

                                            ElseIf strFieldname = "StorageLocation" Then

                                                ' The storage location keeps only its code. A
                                                ' LocationName child here is passed over and stored
                                                ' nowhere.
                                                For Each objXMLNode4 As Xml.XmlNode In xmlBase6
                                                    xmlBase7 = objXMLNode4.ChildNodes
                                                    strFieldname = objXMLNode4.Name

                                                    If strFieldname = "#text" Then

                                                    Else
                                                        If strFieldname = "LocationCode" Then

                                                            objOutward.Cargo.StorageLocationCode = objXMLNode4.InnerText.Trim

                                                        End If
                                                    End If

                                                Next

                                            ElseIf strFieldname = "TransportEquipment" Then

                                                ' intPos2 equals the number of equipment entries
                                                ' already added, so it indexes the new one. This
                                                ' holds while the list starts empty, and intPos2 is
                                                ' zeroed after each Cargo element, which assumes one
                                                ' Cargo element. At most 99 entries are read.
                                                If intPos2 < 99 Then

                                                    objOutward.CargoTransportEquipments.Add(New TradEPermit.UC.CargoTransportEquipment())
                                                    objOutward.CargoTransportEquipments(intPos2).JobNumber = strJobNumber
                                                    objOutward.CargoTransportEquipments(intPos2).CRNumber = strCRNumber
                                                    objOutward.CargoTransportEquipments(intPos2).UserID = strUserID
                                                    ' This is the default number by position, and it is
                                                    ' replaced by SequenceNumeric when the sender
                                                    ' supplies one.
                                                    objOutward.CargoTransportEquipments(intPos2).SequenceNumber = intPos2 + 1

                                                    For Each objXMLNode4 As Xml.XmlNode In xmlBase6
                                                        xmlBase7 = objXMLNode4.ChildNodes
                                                        strFieldname = objXMLNode4.Name

                                                        If strFieldname = "#text" Then

                                                        Else
                                                            If strFieldname = "SequenceNumeric" Then

                                                                objOutward.CargoTransportEquipments(intPos2).SequenceNumber = Convert.ToInt32(objXMLNode4.InnerText.Trim)

                                                            ElseIf strFieldname = "EquipmentID" Then

                                                                ' EquipmentID is copied as trimmed text, and a
                                                                ' second EquipmentID in the same entry replaces the
                                                                ' first.
                                                                objOutward.CargoTransportEquipments(intPos2).EquipmentID = objXMLNode4.InnerText.Trim

                                                            ElseIf strFieldname = "SizeTypeCode" Then

                                                                ' All three code fields are blanked and then
                                                                ' assigned again from this element. After a repeated
                                                                ' SizeTypeCode, the values therefore come entirely
                                                                ' from the last one.
                                                                objOutward.CargoTransportEquipments(intPos2).SizeTypeCode = String.Empty
                                                                objOutward.CargoTransportEquipments(intPos2).SizeCode = String.Empty
                                                                objOutward.CargoTransportEquipments(intPos2).TypeCode = String.Empty

                                                                ' The code is split by position. Characters 1 to 3
                                                                ' become TypeCode, characters 4 to 8 become
                                                                ' SizeCode, and the full text is kept in
                                                                ' SizeTypeCode. Worked: "ABC12" gives TypeCode "ABC"
                                                                ' and SizeCode "12". A value of three characters or
                                                                ' fewer gives an empty SizeCode, because Mid returns
                                                                ' "" when the start lies past the end.
                                                                objOutward.CargoTransportEquipments(intPos2).TypeCode = Mid(objXMLNode4.InnerText.Trim, 1, 3)
                                                                ' Mid takes up to five characters starting at the
                                                                ' fourth, so characters after the eighth appear only
                                                                ' in SizeTypeCode. Worked: a ten-character code puts
                                                                ' characters 1 to 3 in TypeCode, 4 to 8 in SizeCode,
                                                                ' and all ten in SizeTypeCode.
                                                                objOutward.CargoTransportEquipments(intPos2).SizeCode = Mid(objXMLNode4.InnerText.Trim, 4, 5)
                                                                objOutward.CargoTransportEquipments(intPos2).SizeTypeCode = objXMLNode4.InnerText.Trim

                                                            ElseIf strFieldname = "EquipmentWeightMeasureNumeric" Then

                                                                ' The weight is parsed as an Int32, so "12.5" or
                                                                ' empty text throws FormatException and the catch
                                                                ' reports this element.
                                                                objOutward.CargoTransportEquipments(intPos2).EquipmentWeightMeasureNumeric = Convert.ToInt32(objXMLNode4.InnerText.Trim)

                                                            ElseIf strFieldname = "TransportEquipmentSeal" Then

                                                                ' A seal element is searched only for SealID. The
                                                                ' equipment entry has a single seal field, so when
                                                                ' several SealID elements or several
                                                                ' TransportEquipmentSeal blocks occur, the last
                                                                ' SealID read is kept.
                                                                For Each objXMLNode5 As Xml.XmlNode In xmlBase7
                                                                    xmlBase8 = objXMLNode5.ChildNodes
                                                                    strFieldname = objXMLNode5.Name

                                                                    If strFieldname = "#text" Then

                                                                    Else

                                                                        If strFieldname = "SealID" Then

                                                                            objOutward.CargoTransportEquipments(intPos2).TransportEquipmentSealID = objXMLNode5.InnerText.Trim

                                                                        End If

                                                                    End If

                                                                Next

                                                            End If
                                                        End If
                                                    Next

                                                    ' intPos2 advances only after an entry is stored.
                                                    ' Once 99 entries exist the guard stays false, and
                                                    ' later TransportEquipment elements are skipped
                                                    ' without error.
                                                    intPos2 = intPos2 + 1

                                                End If

                                            ElseIf strFieldname = "BlanketStartDate" Then

                                                ' Only the first eight characters are used, as
                                                ' yyyyMMdd, and time or zone text after them is
                                                ' ignored. Fewer than eight characters or any
                                                ' non-digit throws and ends the parse.
                                                objOutward.Cargo.ExhibitionTemporaryImportPeriodStart = New Date(Convert.ToInt32(objXMLNode3.InnerText.Trim.Substring(0, 4)), _
                                                    Convert.ToInt32(objXMLNode3.InnerText.Trim.Substring(4, 2)), Convert.ToInt32(objXMLNode3.InnerText.Trim.Substring(6, 2)))

                                            End If
                                        End If
                                    Next
                                    ' Zeroing intPos2 restarts equipment indexing for any later
                                    ' Cargo element and leaves the counter at zero for the
                                    ' Transport section.
                                    intPos2 = 0

                                ElseIf strFieldname = "Transport" Then

                                    ' Each InwardTransport or OutwardTransport child adds one row
                                    ' to Transports, and other children of Transport are ignored.
                                    ' Both kinds share intPos2 as their index and write to the
                                    ' same list.
                                    For Each objXMLNode3 As Xml.XmlNode In xmlBase5
                                        xmlBase6 = objXMLNode3.ChildNodes
                                        strFieldname = objXMLNode3.Name

                                        If strFieldname = "#text" Then

                                        Else
                                            If strFieldname = "InwardTransport" Then

                                                objOutward.Transports.Add(New TradEPermit.UC.Transport())
                                                ' intPos2 equals the number of entries already
                                                ' added, so Transports(intPos2) is the entry just
                                                ' created. This holds because intPos2 is zeroed
                                                ' after every Transport block and the list is
                                                ' expected to start empty. Each InwardTransport is
                                                ' numbered 1, 2 and so on by its position in the
                                                ' block.
                                                objOutward.Transports(intPos2).JobNumber = strJobNumber
                                                objOutward.Transports(intPos2).CRNumber = strCRNumber
                                                objOutward.Transports(intPos2).UserID = strUserID
                                                ' Direction marks this row as the inward leg, and
                                                ' the outward branch uses OU. In the shared list
                                                ' this field tells the two kinds of row apart.
                                                objOutward.Transports(intPos2).Direction = "IN"
                                                objOutward.Transports(intPos2).SequenceNumber = intPos2 + 1

                                                For Each objXMLNode4 As Xml.XmlNode In xmlBase6
                                                    xmlBase7 = objXMLNode4.ChildNodes
                                                    strFieldname = objXMLNode4.Name

                                                    If strFieldname = "#text" Then

                                                    Else
                                                        ' TransportMeans is a container. Its TransportMode
                                                        ' child holds the mode code and vessel identifiers,
                                                        ' and its MAWBOUCROBLNumber child holds a reference
                                                        ' number. Any other child, text nodes included,
                                                        ' matches no Case and is ignored.
                                                        If strFieldname = "TransportMeans" Then

                                                            For Each objXMLNode5 As Xml.XmlNode In xmlBase7
                                                                xmlBase8 = objXMLNode5.ChildNodes
                                                                strFieldname = objXMLNode5.Name

                                                                Select Case strFieldname
                                                                    Case "TransportMode"

                                                                        For Each objXMLNode6 As Xml.XmlNode In xmlBase8
                                                                            Dim xmlBase9 As Xml.XmlNodeList = objXMLNode6.ChildNodes
                                                                            strFieldname = objXMLNode6.Name

                                                                            If strFieldname = "#text" Then

                                                                            Else
                                                                                If strFieldname = "ModeCode" Then

                                                                                    objOutward.Transports(intPos2).TransportModeCode = objXMLNode6.InnerText.Trim

                                                                                ElseIf strFieldname = "ConveyanceReferenceNumber" Then

                                                                                    ' The element-to-property mapping is not name for
                                                                                    ' name here. ConveyanceReferenceNumber goes to
                                                                                    ' TransportID, and next TransportIdentifier goes to
                                                                                    ' VesselName.
                                                                                    objOutward.Transports(intPos2).TransportID = objXMLNode6.InnerText.Trim

                                                                                ElseIf strFieldname = "TransportIdentifier" Then

                                                                                    objOutward.Transports(intPos2).VesselName = objXMLNode6.InnerText.Trim

                                                                                End If
                                                                            End If

                                                                        Next

                                                                    Case "MAWBOUCROBLNumber"

                                                                        ' The full text of the element is taken, including
                                                                        ' the text of any children.
                                                                        objOutward.Transports(intPos2).MAWBOUCROBLNumber = objXMLNode5.InnerText.Trim

                                                                End Select


                                                            Next

                                                        ElseIf strFieldname = "ArrivalDate" Then

                                                            ' The date is read as yyyyMMdd from the first eight
                                                            ' characters. Shorter or non-numeric text throws,
                                                            ' and the catch reports ArrivalDate as the field.
                                                            objOutward.Transports(intPos2).ArrivalDate = New Date(Convert.ToInt32(objXMLNode4.InnerText.Trim.Substring(0, 4)), _
                                                                Convert.ToInt32(objXMLNode4.InnerText.Trim.Substring(4, 2)), Convert.ToInt32(objXMLNode4.InnerText.Trim.Substring(6, 2)))

                                                        ElseIf strFieldname = "LoadingPort" Then

                                                            ' LoadingPort is read only on the inward leg. The
                                                            ' outward leg reads DischargePort and
                                                            ' FinalDestinationCountry instead.
                                                            objOutward.Transports(intPos2).LoadingPort = objXMLNode4.InnerText.Trim

                                                        End If
                                                    End If

                                                Next

                                                ' Advancing after the row is complete keeps intPos2
                                                ' equal to Transports.Count for the next leg.
                                                intPos2 = intPos2 + 1

                                            ElseIf strFieldname = "OutwardTransport" Then

                                                objOutward.Transports.Add(New TradEPermit.UC.Transport())
                                                ' intPos2 is advanced after an outward entry as
                                                ' after an inward one, so Transports(intPos2) is
                                                ' the entry just added whatever the order of the
                                                ' legs in this block.
                                                objOutward.Transports(intPos2).JobNumber = strJobNumber
                                                objOutward.Transports(intPos2).CRNumber = strCRNumber
                                                objOutward.Transports(intPos2).UserID = strUserID
                                                objOutward.Transports(intPos2).Direction = "OU"
                                                ' Count is read after the Add above. Count > 1 means
                                                ' an inward entry already exists, and this outward
                                                ' entry gets sequence 2; alone it gets sequence 1.
                                                ' Worked: Inward then Outward gives IN/1 and OU/2,
                                                ' and Outward alone gives OU/1.
                                                If objOutward.Transports.Count > 1 Then
                                                    objOutward.Transports(intPos2).SequenceNumber = 2
                                                Else
                                                    ' The test counts every row in Transports, so the
                                                    ' number reflects position, not direction. Worked:
                                                    ' Outward then Inward gives OU/1 and IN/2, and two
                                                    ' OutwardTransport elements give OU/1 and OU/2.
                                                    objOutward.Transports(intPos2).SequenceNumber = 1
                                                End If


                                                For Each objXMLNode4 As Xml.XmlNode In xmlBase6
                                                    xmlBase7 = objXMLNode4.ChildNodes
                                                    strFieldname = objXMLNode4.Name

                                                    If strFieldname = "#text" Then

                                                    Else
                                                        ' The outward leg reads the same TransportMeans
                                                        ' layout as the inward leg. It also reads
                                                        ' AdditionalVesselInformation, DepartureDate,
                                                        ' DischargePort and FinalDestinationCountry.
                                                        If strFieldname = "TransportMeans" Then

                                                            For Each objXMLNode5 As Xml.XmlNode In xmlBase7
                                                                xmlBase8 = objXMLNode5.ChildNodes
                                                                strFieldname = objXMLNode5.Name

                                                                Select Case strFieldname
                                                                    Case "TransportMode"

                                                                        For Each objXMLNode6 As Xml.XmlNode In xmlBase8
                                                                            Dim xmlBase9 As Xml.XmlNodeList = objXMLNode6.ChildNodes
                                                                            strFieldname = objXMLNode6.Name

                                                                            If strFieldname = "#text" Then

                                                                            Else
                                                                                If strFieldname = "ModeCode" Then

                                                                                    objOutward.Transports(intPos2).TransportModeCode = objXMLNode6.InnerText.Trim

                                                                                ElseIf strFieldname = "ConveyanceReferenceNumber" Then

                                                                                    objOutward.Transports(intPos2).TransportID = objXMLNode6.InnerText.Trim

                                                                                ElseIf strFieldname = "TransportIdentifier" Then

                                                                                    objOutward.Transports(intPos2).VesselName = objXMLNode6.InnerText.Trim

                                                                                End If
                                                                            End If

                                                                        Next

                                                                    Case "MAWBOUCROBLNumber"

                                                                        objOutward.Transports(intPos2).MAWBOUCROBLNumber = objXMLNode5.InnerText.Trim

                                                                End Select


                                                            Next

                                                        ElseIf strFieldname = "AdditionalVesselInformation" Then

                                                            ' AdditionalVesselInformation fills vessel details
                                                            ' on this outward row. Text nodes and unknown
                                                            ' children match no Case and are ignored.
                                                            For Each objXMLNode5 As Xml.XmlNode In xmlBase7
                                                                xmlBase8 = objXMLNode5.ChildNodes
                                                                strFieldname = objXMLNode5.Name

                                                                Select Case strFieldname
                                                                    Case "VesselType"

                                                                        objOutward.Transports(intPos2).VesselType = objXMLNode5.InnerText.Trim

                                                                    Case "NetRegisterTonnage"

                                                                        objOutward.Transports(intPos2).NetRegisterTonnage = Convert.ToDouble(objXMLNode5.InnerText.Trim)

                                                                    Case "VesselNationality"

                                                                        objOutward.Transports(intPos2).VesselNationality = objXMLNode5.InnerText.Trim

                                                                    Case "TowingVessel"

                                                                        ' TowingVessel has no text-node test, but text nodes
                                                                        ' cannot match ModeCode, VesselID or VesselName, so
                                                                        ' they are ignored all the same.
                                                                        For Each objXMLNode6 As Xml.XmlNode In xmlBase8
                                                                            Dim xmlBase9 As Xml.XmlNodeList = objXMLNode6.ChildNodes
                                                                            strFieldname = objXMLNode6.Name

                                                                            ' This writes the same TransportModeCode as
                                                                            ' TransportMeans/TransportMode, so whichever of the
                                                                            ' two appears later in the document wins.
                                                                            If strFieldname = "ModeCode" Then

                                                                                objOutward.Transports(intPos2).TransportModeCode = objXMLNode6.InnerText.Trim

                                                                            ElseIf strFieldname = "VesselID" Then

                                                                                objOutward.Transports(intPos2).TowingVesselID = objXMLNode6.InnerText.Trim

                                                                            ElseIf strFieldname = "VesselName" Then

                                                                                objOutward.Transports(intPos2).TowingVesselName = objXMLNode6.InnerText.Trim
                                                                            End If

                                                                        Next

                                                                    Case "LoadingNextPort"

                                                                        objOutward.Transports(intPos2).LoadingNextPort = objXMLNode5.InnerText.Trim

                                                                    Case "LoadingFinalPort"

                                                                        objOutward.Transports(intPos2).LoadingFinalPort = objXMLNode5.InnerText.Trim

                                                                End Select

                                                            Next

                                                        ElseIf strFieldname = "DepartureDate" Then

                                                            ' The date is read as yyyyMMdd from the first eight
                                                            ' characters, as for the arrival date. Shorter or
                                                            ' non-numeric text throws, and the catch reports
                                                            ' DepartureDate as the field.
                                                            objOutward.Transports(intPos2).DepartureDate = New Date(Convert.ToInt32(objXMLNode4.InnerText.Trim.Substring(0, 4)), _
                                                                Convert.ToInt32(objXMLNode4.InnerText.Trim.Substring(4, 2)), Convert.ToInt32(objXMLNode4.InnerText.Trim.Substring(6, 2)))

                                                        ElseIf strFieldname = "DischargePort" Then

                                                            objOutward.Transports(intPos2).DischargePort = objXMLNode4.InnerText.Trim

                                                        ElseIf strFieldname = "FinalDestinationCountry" Then

                                                            objOutward.Transports(intPos2).FinalDestinationCountry = objXMLNode4.InnerText.Trim

                                                        End If
                                                    End If

                                                Next

                                                intPos2 = intPos2 + 1

                                            End If
                                        End If

                                    Next
                                    intPos2 = 0

                                ElseIf strFieldname = "Party" Then

                                    ' The element name decides each party's Type code:
                                    ' DeclarantParty DT, DeclaringAgentParty AE,
                                    ' FreightForwarderParty FW, InwardCarrierAgentParty CG,
                                    ' ImporterParty IM, OutwardCarrierAgentParty CA, ExporterParty
                                    ' EX, ConsigneeParty CN, EndUserParty UC and ManufacturerParty
                                    ' MF. An unknown child name adds nothing. This section leaves
                                    ' every counter untouched.
                                    For Each objXMLNode3 As Xml.XmlNode In xmlBase5
                                        xmlBase6 = objXMLNode3.ChildNodes
                                        strFieldname = objXMLNode3.Name

                                        If strFieldname = "#text" Then

                                        Else
                                            If strFieldname = "DeclarantParty" Then

                                                ' Each party element becomes a new Party in the one
                                                ' shared Parties list, and Type tells the kinds
                                                ' apart. A repeated element adds a second entry with
                                                ' the same Type.
                                                objParty = New TradEPermit.UC.Party
                                                ' Every party row carries the same job, CR and user
                                                ' keys as the other rows, set before its children
                                                ' are read.
                                                objParty.JobNumber = strJobNumber
                                                objParty.CRNumber = strCRNumber
                                                objParty.UserID = strUserID
                                                objParty.Type = "DT"

                                                For Each objXMLNode4 As Xml.XmlNode In xmlBase6
                                                    xmlBase7 = objXMLNode4.ChildNodes
                                                    strFieldname = objXMLNode4.Name

                                                    If strFieldname = "#text" Then

                                                    Else
                                                        ' For the declarant only PersonInformation and
                                                        ' Telephone are read. PartyIdentification and
                                                        ' PartyName children, which other party kinds use,
                                                        ' match nothing here.
                                                        If strFieldname = "PersonInformation" Then

                                                            For Each objXMLNode5 As Xml.XmlNode In xmlBase7
                                                                strFieldname = objXMLNode5.Name

                                                                If strFieldname = "#text" Then

                                                                Else
                                                                    If strFieldname = "CodeValue" Then

                                                                        ' CodeValue fills ICNumber, which no other party
                                                                        ' kind in this method fills. A repeated CodeValue
                                                                        ' keeps the last value.
                                                                        objParty.ICNumber = objXMLNode5.InnerText.Trim

                                                                    ElseIf strFieldname = "Name" Then

                                                                        ' Only the first Name element is kept, at full
                                                                        ' length. CodeValue goes to ICNumber.
                                                                        If Len(objParty.Name1) <= 0 Then
                                                                            If Len(objXMLNode5.InnerText.Trim) > 0 Then
                                                                                objParty.Name1 = objXMLNode5.InnerText.Trim
                                                                            Else
                                                                                objParty.Name1 = objXMLNode5.InnerText.Trim
                                                                            End If
                                                                        End If

                                                                    End If
                                                                End If
                                                            Next

                                                        ElseIf strFieldname = "Telephone" Then

                                                            ' Telephone is taken as the trimmed text of the
                                                            ' whole element, so the text of any child is joined
                                                            ' into it.
                                                            objParty.TelephoneNumber = objXMLNode4.InnerText.Trim

                                                        End If
                                                    End If

                                                Next

                                                ' The party is added after its children are read. A
                                                ' DeclarantParty with no recognised children still
                                                ' produces a row holding only its keys and Type.
                                                objOutward.Parties.Add(objParty)

                                            ElseIf strFieldname = "DeclaringAgentParty" Then

                                                objParty = New TradEPermit.UC.Party
                                                objParty.JobNumber = strJobNumber
                                                objParty.CRNumber = strCRNumber
                                                objParty.UserID = strUserID
                                                objParty.Type = "AE"

                                                For Each objXMLNode4 As Xml.XmlNode In xmlBase6
                                                    xmlBase7 = objXMLNode4.ChildNodes
                                                    strFieldname = objXMLNode4.Name

                                                    If strFieldname = "#text" Then

                                                    Else
                                                        ' PartyIdentification supplies PartyCRNumber and
                                                        ' PartyName supplies up to two name lines. Any other
                                                        ' child of this party is ignored.
                                                        If strFieldname = "PartyIdentification" Then

                                                            For Each objXMLNode5 As Xml.XmlNode In xmlBase7
                                                                xmlBase8 = objXMLNode5.ChildNodes
                                                                strFieldname = objXMLNode5.Name

                                                                If strFieldname = "#text" Then

                                                                Else

                                                                    If strFieldname = "ID" Then

                                                                        ' If PartyIdentification holds several ID elements,
                                                                        ' the last one wins.
                                                                        objParty.PartyCRNumber = objXMLNode5.InnerText.Trim

                                                                    End If
                                                                End If
                                                            Next

                                                        ElseIf strFieldname = "PartyName" Then

                                                            For Each objXMLNode5 As Xml.XmlNode In xmlBase7
                                                                xmlBase8 = objXMLNode5.ChildNodes
                                                                strFieldname = objXMLNode5.Name

                                                                If strFieldname = "#text" Then

                                                                Else
                                                                    If strFieldname = "Name" Then
                                                                        ' Only the first two Name elements are used, and the
                                                                        ' first is cut to 50 characters for PartyName1. Any
                                                                        ' further Name elements are ignored.
                                                                        If Len(objParty.PartyName1) <= 0 Then
                                                                            ' Worked: a 70-character first Name keeps characters
                                                                            ' 1 to 50 in PartyName1 and drops the other 20.
                                                                            If Len(objXMLNode5.InnerText.Trim) > 50 Then
                                                                                objParty.PartyName1 = Mid(objXMLNode5.InnerText.Trim, 1, 50)
                                                                            Else
                                                                                objParty.PartyName1 = objXMLNode5.InnerText.Trim
                                                                            End If
                                                                        ElseIf Len(objParty.PartyName2) <= 0 Then
                                                                            If Len(objXMLNode5.InnerText.Trim) > 50 Then
                                                                                objParty.PartyName2 = Mid(objXMLNode5.InnerText.Trim, 51, 50)
                                                                            Else
                                                                                objParty.PartyName2 = objXMLNode5.InnerText.Trim
                                                                            End If
                                                                        End If
                                                                    End If
                                                                End If
                                                            Next
                                                        End If
                                                    End If
                                                Next

                                                objOutward.Parties.Add(objParty)

                                            ElseIf strFieldname = "FreightForwarderParty" Then

                                                ' The forwarder, and next the inward carrier agent,
                                                ' are built exactly as the declaring agent above and
                                                ' differ only in Type.
                                                objParty = New TradEPermit.UC.Party
                                                objParty.JobNumber = strJobNumber
                                                objParty.CRNumber = strCRNumber
                                                objParty.UserID = strUserID
                                                objParty.Type = "FW"

                                                For Each objXMLNode4 As Xml.XmlNode In xmlBase6
                                                    xmlBase7 = objXMLNode4.ChildNodes
                                                    strFieldname = objXMLNode4.Name

                                                    If strFieldname = "#text" Then

                                                    Else

                                                        If strFieldname = "PartyIdentification" Then

                                                            For Each objXMLNode5 As Xml.XmlNode In xmlBase7
                                                                xmlBase8 = objXMLNode5.ChildNodes
                                                                strFieldname = objXMLNode5.Name

                                                                If strFieldname = "#text" Then

                                                                Else
                                                                    If strFieldname = "ID" Then

                                                                        objParty.PartyCRNumber = objXMLNode5.InnerText.Trim

                                                                    End If

                                                                End If

                                                            Next

                                                        ElseIf strFieldname = "PartyName" Then

                                                            For Each objXMLNode5 As Xml.XmlNode In xmlBase7
                                                                xmlBase8 = objXMLNode5.ChildNodes
                                                                strFieldname = objXMLNode5.Name

                                                                If strFieldname = "#text" Then

                                                                Else
                                                                    If strFieldname = "Name" Then
                                                                        ' The same rule applies as for the agent: the first
                                                                        ' Name is cut to 50 characters, and only two Name
                                                                        ' elements are used.
                                                                        If Len(objParty.PartyName1) <= 0 Then
                                                                            If Len(objXMLNode5.InnerText.Trim) > 50 Then
                                                                                objParty.PartyName1 = Mid(objXMLNode5.InnerText.Trim, 1, 50)
                                                                            Else
                                                                                objParty.PartyName1 = objXMLNode5.InnerText.Trim
                                                                            End If
                                                                        ElseIf Len(objParty.PartyName2) <= 0 Then
                                                                            If Len(objXMLNode5.InnerText.Trim) > 50 Then
                                                                                objParty.PartyName2 = Mid(objXMLNode5.InnerText.Trim, 51, 50)
                                                                            Else
                                                                                objParty.PartyName2 = objXMLNode5.InnerText.Trim
                                                                            End If
                                                                        End If
                                                                    End If

                                                                End If

                                                            Next

                                                        End If
                                                    End If
                                                Next

                                                objOutward.Parties.Add(objParty)

                                            ElseIf strFieldname = "InwardCarrierAgentParty" Then

                                                objParty = New TradEPermit.UC.Party
                                                objParty.JobNumber = strJobNumber
                                                objParty.CRNumber = strCRNumber
                                                objParty.UserID = strUserID
                                                objParty.Type = "CG"

                                                For Each objXMLNode4 As Xml.XmlNode In xmlBase6
                                                    xmlBase7 = objXMLNode4.ChildNodes
                                                    strFieldname = objXMLNode4.Name

                                                    If strFieldname = "#text" Then

                                                    Else
                                                        If strFieldname = "PartyIdentification" Then

                                                            For Each objXMLNode5 As Xml.XmlNode In xmlBase7
                                                                xmlBase8 = objXMLNode5.ChildNodes
                                                                strFieldname = objXMLNode5.Name

                                                                If strFieldname = "#text" Then

                                                                Else

                                                                    If strFieldname = "ID" Then

                                                                        objParty.PartyCRNumber = objXMLNode5.InnerText.Trim

                                                                    End If

                                                                End If

                                                            Next

                                                        ElseIf strFieldname = "PartyName" Then

                                                            For Each objXMLNode5 As Xml.XmlNode In xmlBase7
                                                                xmlBase8 = objXMLNode5.ChildNodes
                                                                strFieldname = objXMLNode5.Name

                                                                If strFieldname = "#text" Then

                                                                Else
                                                                    If strFieldname = "Name" Then
                                                                        ' The same rule applies as for the agent: the first
                                                                        ' Name is cut to 50 characters, and only two Name
                                                                        ' elements are used.
                                                                        If Len(objParty.PartyName1) <= 0 Then
                                                                            If Len(objXMLNode5.InnerText.Trim) > 50 Then
                                                                                objParty.PartyName1 = Mid(objXMLNode5.InnerText.Trim, 1, 50)
                                                                            Else
                                                                                objParty.PartyName1 = objXMLNode5.InnerText.Trim
                                                                            End If
                                                                        ElseIf Len(objParty.PartyName2) <= 0 Then
                                                                            If Len(objXMLNode5.InnerText.Trim) > 50 Then
                                                                                objParty.PartyName2 = Mid(objXMLNode5.InnerText.Trim, 51, 50)
                                                                            Else
                                                                                objParty.PartyName2 = objXMLNode5.InnerText.Trim
                                                                            End If
                                                                        End If
                                                                    End If
                                                                End If
                                                            Next
                                                        End If
                                                    End If
                                                Next

                                                objOutward.Parties.Add(objParty)

                                            ElseIf strFieldname = "ImporterParty" Then

                                                objParty = New TradEPermit.UC.Party
                                                objParty.JobNumber = strJobNumber
                                                objParty.CRNumber = strCRNumber
                                                objParty.UserID = strUserID
                                                objParty.Type = "IM"

                                                For Each objXMLNode4 As Xml.XmlNode In xmlBase6
                                                    xmlBase7 = objXMLNode4.ChildNodes
                                                    strFieldname = objXMLNode4.Name

                                                    If strFieldname = "#text" Then

                                                    Else
                                                        If strFieldname = "PartyIdentification" Then

                                                            For Each objXMLNode5 As Xml.XmlNode In xmlBase7
                                                                xmlBase8 = objXMLNode5.ChildNodes
                                                                strFieldname = objXMLNode5.Name

                                                                ' Only ID is matched, and a text node never carries
                                                                ' that name, so no "#text" check is needed here.
                                                                If strFieldname.Equals("ID") Then

                                                                    objParty.PartyCRNumber = objXMLNode5.InnerText.Trim

                                                                End If
                                                            Next

                                                        ElseIf strFieldname = "PartyName" Then

                                                            For Each objXMLNode5 As Xml.XmlNode In xmlBase7
                                                                xmlBase8 = objXMLNode5.ChildNodes
                                                                strFieldname = objXMLNode5.Name

                                                                If strFieldname = "#text" Then

                                                                Else
                                                                    If strFieldname = "Name" Then
                                                                        ' The importer allows three name slots of 35
                                                                        ' characters, and the first Name element is cut to
                                                                        ' 35 characters. A fourth Name element is ignored.
                                                                        If Len(objParty.PartyName1) <= 0 Then
                                                                            If Len(objXMLNode5.InnerText.Trim) > 35 Then
                                                                                objParty.PartyName1 = Mid(objXMLNode5.InnerText.Trim, 1, 35)
                                                                            Else
                                                                                objParty.PartyName1 = objXMLNode5.InnerText.Trim
                                                                            End If
                                                                        ElseIf Len(objParty.PartyName2) <= 0 Then
                                                                            If Len(objXMLNode5.InnerText.Trim) > 35 Then
                                                                                objParty.PartyName2 = Mid(objXMLNode5.InnerText.Trim, 36, 35)
                                                                            Else
                                                                                objParty.PartyName2 = objXMLNode5.InnerText.Trim
                                                                            End If
                                                                        ElseIf Len(objParty.PartyName3) <= 0 Then
                                                                            If Len(objXMLNode5.InnerText.Trim) > 35 Then
                                                                                objParty.PartyName3 = Mid(objXMLNode5.InnerText.Trim, 71, 35)
                                                                            Else
                                                                                objParty.PartyName3 = objXMLNode5.InnerText.Trim
                                                                            End If
                                                                        End If
                                                                    End If
                                                                End If
                                                            Next
                                                        End If
                                                    End If
                                                Next

                                                objOutward.Parties.Add(objParty)

                                            ElseIf strFieldname = "OutwardCarrierAgentParty" Then

                                                objParty = New TradEPermit.UC.Party
                                                objParty.JobNumber = strJobNumber
                                                objParty.CRNumber = strCRNumber
                                                objParty.UserID = strUserID
                                                objParty.Type = "CA"

                                                For Each objXMLNode4 As Xml.XmlNode In xmlBase6
                                                    xmlBase7 = objXMLNode4.ChildNodes
                                                    strFieldname = objXMLNode4.Name

                                                    If strFieldname = "#text" Then

                                                    Else
                                                        If strFieldname = "PartyIdentification" Then

                                                            For Each objXMLNode5 As Xml.XmlNode In xmlBase7
                                                                xmlBase8 = objXMLNode5.ChildNodes
                                                                strFieldname = objXMLNode5.Name

                                                                ' As for the importer, only ID is matched here, so
                                                                ' text nodes need no separate test.
                                                                If strFieldname.Equals("ID") Then

                                                                    objParty.PartyCRNumber = objXMLNode5.InnerText.Trim

                                                                End If
                                                            Next

                                                        ElseIf strFieldname = "PartyName" Then

                                                            For Each objXMLNode5 As Xml.XmlNode In xmlBase7
                                                                xmlBase8 = objXMLNode5.ChildNodes
                                                                strFieldname = objXMLNode5.Name

                                                                If strFieldname = "#text" Then

                                                                Else
                                                                    If strFieldname = "Name" Then
                                                                        ' The first Name is cut to 50 characters, and only
                                                                        ' two Name elements are used.
                                                                        If Len(objParty.PartyName1) <= 0 Then
                                                                            If Len(objXMLNode5.InnerText.Trim) > 50 Then
                                                                                objParty.PartyName1 = Mid(objXMLNode5.InnerText.Trim, 1, 50)
                                                                            Else
                                                                                objParty.PartyName1 = objXMLNode5.InnerText.Trim
                                                                            End If
                                                                        ElseIf Len(objParty.PartyName2) <= 0 Then
                                                                            If Len(objXMLNode5.InnerText.Trim) > 50 Then
                                                                                objParty.PartyName2 = Mid(objXMLNode5.InnerText.Trim, 51, 50)
                                                                            Else
                                                                                objParty.PartyName2 = objXMLNode5.InnerText.Trim
                                                                            End If
                                                                        End If
                                                                    End If

                                                                End If

                                                            Next

                                                        End If
                                                    End If
                                                Next

                                                objOutward.Parties.Add(objParty)

                                            ElseIf strFieldname = "ExporterParty" Then

                                                ' The exporter nests its identification and names
                                                ' one level deeper, under PartyDetail, and also
                                                ' reads an address block. The agents, forwarder,
                                                ' carriers and importer read PartyIdentification and
                                                ' PartyName directly.
                                                objParty = New TradEPermit.UC.Party
                                                objParty.JobNumber = strJobNumber
                                                objParty.CRNumber = strCRNumber
                                                objParty.UserID = strUserID
                                                objParty.Type = "EX"

                                                For Each objXMLNode4 As Xml.XmlNode In xmlBase6
                                                    xmlBase7 = objXMLNode4.ChildNodes
                                                    strFieldname = objXMLNode4.Name

                                                    If strFieldname = "#text" Then

                                                    Else
                                                        ' PartyDetail may hold both PartyIdentification and
                                                        ' PartyName, and each is walked one level further
                                                        ' down for its ID or Name children.
                                                        If strFieldname = "PartyDetail" Then

                                                            For Each objXMLNode5 As Xml.XmlNode In xmlBase7
                                                                xmlBase8 = objXMLNode5.ChildNodes
                                                                strFieldname = objXMLNode5.Name

                                                                If strFieldname = "#text" Then
                                                                Else
                                                                    If strFieldname = "PartyIdentification" Then

                                                                        For Each objXMLNode6 As Xml.XmlNode In xmlBase8
                                                                            strFieldname = objXMLNode6.Name

                                                                            If strFieldname = "#text" Then
                                                                            Else
                                                                                If strFieldname = "ID" Then
                                                                                    objParty.PartyCRNumber = objXMLNode5.InnerText.Trim
                                                                                End If
                                                                            End If
                                                                        Next

                                                                    ElseIf strFieldname = "PartyName" Then

                                                                        For Each objXMLNode6 As Xml.XmlNode In xmlBase8
                                                                            strFieldname = objXMLNode6.Name

                                                                            If strFieldname = "#text" Then
                                                                            Else
                                                                                If strFieldname = "Name" Then
                                                                                    ' Exporter names use 35-character slots, and only
                                                                                    ' two Name elements are used.
                                                                                    If Len(objParty.PartyName1) <= 0 Then
                                                                                        If Len(objXMLNode6.InnerText.Trim) > 35 Then
                                                                                            objParty.PartyName1 = Mid(objXMLNode6.InnerText.Trim, 1, 35)
                                                                                        Else
                                                                                            objParty.PartyName1 = objXMLNode6.InnerText.Trim
                                                                                        End If
                                                                                    ElseIf Len(objParty.PartyName2) <= 0 Then
                                                                                        If Len(objXMLNode6.InnerText.Trim) > 35 Then
                                                                                            objParty.PartyName2 = Mid(objXMLNode6.InnerText.Trim, 36, 35)
                                                                                        Else
                                                                                            objParty.PartyName2 = objXMLNode6.InnerText.Trim
                                                                                        End If
                                                                                    End If
                                                                                End If
                                                                            End If
                                                                        Next
                                                                    End If
                                                                End If
                                                            Next

                                                        ElseIf strFieldname = "AddressLine" Then

                                                            ' AddressLine is a container. Its Line children fill
                                                            ' the two address slots, and its other named
                                                            ' children copy into single fields, where a repeat
                                                            ' overwrites the earlier value. Unknown and text
                                                            ' children match no Case.
                                                            For Each objXMLNode5 As Xml.XmlNode In xmlBase7
                                                                strFieldname = objXMLNode5.Name

                                                                Select Case strFieldname
                                                                    Case "Line"

                                                                        ' The first two Line elements become the two address
                                                                        ' lines, and later ones are ignored. A Line with
                                                                        ' empty text leaves its slot open for the next Line.
                                                                        If Len(objParty.PartyAddress1) <= 0 Then
                                                                            objParty.PartyAddress1 = objXMLNode5.InnerText.Trim
                                                                        ElseIf Len(objParty.PartyAddress2) <= 0 Then
                                                                            objParty.PartyAddress2 = objXMLNode5.InnerText.Trim
                                                                        End If

                                                                    Case "CityName"

                                                                        objParty.CityName = objXMLNode5.InnerText.Trim

                                                                    Case "CountrySubentityCode"

                                                                        objParty.CountrySubentityCode = objXMLNode5.InnerText.Trim

                                                                    Case "CountrySubentity"

                                                                        objParty.CountrySubentity = objXMLNode5.InnerText.Trim

                                                                    Case "PostalZone"

                                                                        objParty.PostalZone = objXMLNode5.InnerText.Trim

                                                                    Case "CountryCode"

                                                                        objParty.CountryCode = objXMLNode5.InnerText.Trim

                                                                End Select

                                                            Next

                                                        End If
                                                    End If
                                                Next

                                                objOutward.Parties.Add(objParty)

                                            ElseIf strFieldname = "ConsigneeParty" Then

                                                objParty = New TradEPermit.UC.Party
                                                objParty.JobNumber = strJobNumber
                                                objParty.CRNumber = strCRNumber
                                                objParty.UserID = strUserID
                                                objParty.Type = "CN"

                                                For Each objXMLNode4 As Xml.XmlNode In xmlBase6
                                                    xmlBase7 = objXMLNode4.ChildNodes
                                                    strFieldname = objXMLNode4.Name

                                                    If strFieldname = "#text" Then

                                                    Else
                                                        ' The consignee has no identification block and
                                                        ' reads only PartyName and AddressLine.
                                                        If strFieldname = "PartyName" Then

                                                            For Each objXMLNode5 As Xml.XmlNode In xmlBase7
                                                                xmlBase8 = objXMLNode5.ChildNodes
                                                                strFieldname = objXMLNode5.Name

                                                                If strFieldname = "#text" Then

                                                                Else
                                                                    If strFieldname = "Name" Then
                                                                        ' Consignee names use 35-character slots, and only
                                                                        ' two Name elements are used.
                                                                        If Len(objParty.PartyName1) <= 0 Then
                                                                            If Len(objXMLNode5.InnerText.Trim) > 35 Then
                                                                                objParty.PartyName1 = Mid(objXMLNode5.InnerText.Trim, 1, 35)
                                                                            Else
                                                                                objParty.PartyName1 = objXMLNode5.InnerText.Trim
                                                                            End If
                                                                        ElseIf Len(objParty.PartyName2) <= 0 Then
                                                                            If Len(objXMLNode5.InnerText.Trim) > 35 Then
                                                                                objParty.PartyName2 = Mid(objXMLNode5.InnerText.Trim, 36, 35)
                                                                            Else
                                                                                objParty.PartyName2 = objXMLNode5.InnerText.Trim
                                                                            End If
                                                                        End If
                                                                    End If

                                                                End If

                                                            Next

                                                        ElseIf strFieldname = "AddressLine" Then

                                                            For Each objXMLNode5 As Xml.XmlNode In xmlBase7
                                                                strFieldname = objXMLNode5.Name

                                                                Select Case strFieldname
                                                                    Case "Line"

                                                                        ' The first two Line elements become the two address
                                                                        ' lines, and later ones are ignored. A Line with
                                                                        ' empty text leaves its slot open for the next Line.
                                                                        If Len(objParty.PartyAddress1) <= 0 Then
                                                                            objParty.PartyAddress1 = objXMLNode5.InnerText.Trim
                                                                        ElseIf Len(objParty.PartyAddress2) <= 0 Then
                                                                            objParty.PartyAddress2 = objXMLNode5.InnerText.Trim
                                                                        End If

                                                                    Case "CityName"

                                                                        objParty.CityName = objXMLNode5.InnerText.Trim

                                                                    Case "CountrySubentityCode"

                                                                        objParty.CountrySubentityCode = objXMLNode5.InnerText.Trim

                                                                    Case "CountrySubentity"

                                                                        objParty.CountrySubentity = objXMLNode5.InnerText.Trim

                                                                    Case "PostalZone"

                                                                        objParty.PostalZone = objXMLNode5.InnerText.Trim

                                                                    Case "CountryCode"

                                                                        objParty.CountryCode = objXMLNode5.InnerText.Trim

                                                                End Select

                                                            Next

                                                        End If
                                                    End If
                                                Next

                                                objOutward.Parties.Add(objParty)

                                            ElseIf strFieldname = "EndUserParty" Then

                                                objParty = New TradEPermit.UC.Party
                                                objParty.JobNumber = strJobNumber
                                                objParty.CRNumber = strCRNumber
                                                objParty.UserID = strUserID
                                                objParty.Type = "UC"

                                                For Each objXMLNode4 As Xml.XmlNode In xmlBase6
                                                    xmlBase7 = objXMLNode4.ChildNodes
                                                    strFieldname = objXMLNode4.Name

                                                    If strFieldname = "#text" Then

                                                    Else
                                                        ' Like the consignee, the end user reads only
                                                        ' PartyName and AddressLine, but its name slots hold
                                                        ' 50 characters.
                                                        If strFieldname = "PartyName" Then

                                                            For Each objXMLNode5 As Xml.XmlNode In xmlBase7
                                                                xmlBase8 = objXMLNode5.ChildNodes
                                                                strFieldname = objXMLNode5.Name

                                                                If strFieldname = "#text" Then

                                                                Else
                                                                    If strFieldname = "Name" Then
                                                                        ' End-user names use 50-character slots, and only
                                                                        ' two Name elements are used.
                                                                        If Len(objParty.PartyName1) <= 0 Then
                                                                            If Len(objXMLNode5.InnerText.Trim) > 50 Then
                                                                                objParty.PartyName1 = Mid(objXMLNode5.InnerText.Trim, 1, 50)
                                                                            Else
                                                                                objParty.PartyName1 = objXMLNode5.InnerText.Trim
                                                                            End If
                                                                        ElseIf Len(objParty.PartyName2) <= 0 Then
                                                                            If Len(objXMLNode5.InnerText.Trim) > 50 Then
                                                                                objParty.PartyName2 = Mid(objXMLNode5.InnerText.Trim, 51, 50)
                                                                            Else
                                                                                objParty.PartyName2 = objXMLNode5.InnerText.Trim
                                                                            End If
                                                                        End If
                                                                    End If

                                                                End If

                                                            Next

                                                        ElseIf strFieldname = "AddressLine" Then

                                                            For Each objXMLNode5 As Xml.XmlNode In xmlBase7
                                                                strFieldname = objXMLNode5.Name

                                                                Select Case strFieldname
                                                                    Case "Line"

                                                                        ' The first two Line elements become the two address
                                                                        ' lines, and later ones are ignored. A Line with
                                                                        ' empty text leaves its slot open for the next Line.
                                                                        If Len(objParty.PartyAddress1) <= 0 Then
                                                                            objParty.PartyAddress1 = objXMLNode5.InnerText.Trim
                                                                        ElseIf Len(objParty.PartyAddress2) <= 0 Then
                                                                            objParty.PartyAddress2 = objXMLNode5.InnerText.Trim
                                                                        End If

                                                                    Case "CityName"

                                                                        objParty.CityName = objXMLNode5.InnerText.Trim

                                                                    Case "CountrySubentityCode"

                                                                        objParty.CountrySubentityCode = objXMLNode5.InnerText.Trim

                                                                    Case "CountrySubentity"

                                                                        objParty.CountrySubentity = objXMLNode5.InnerText.Trim

                                                                    Case "PostalZone"

                                                                        objParty.PostalZone = objXMLNode5.InnerText.Trim

                                                                    Case "CountryCode"

                                                                        objParty.CountryCode = objXMLNode5.InnerText.Trim

                                                                End Select

                                                            Next

                                                        End If
                                                    End If
                                                Next

                                                objOutward.Parties.Add(objParty)

                                            ElseIf strFieldname = "ManufacturerParty" Then

                                                objParty = New TradEPermit.UC.Party
                                                objParty.JobNumber = strJobNumber
                                                objParty.CRNumber = strCRNumber
                                                objParty.UserID = strUserID
                                                objParty.Type = "MF"

                                                For Each objXMLNode4 As Xml.XmlNode In xmlBase6
                                                    xmlBase7 = objXMLNode4.ChildNodes
                                                    strFieldname = objXMLNode4.Name

                                                    If strFieldname = "#text" Then

                                                    Else
                                                        ' The manufacturer follows the exporter layout:
                                                        ' PartyDetail for identification and names, plus
                                                        ' AddressLine.
                                                        If strFieldname = "PartyDetail" Then

                                                            For Each objXMLNode5 As Xml.XmlNode In xmlBase7
                                                                xmlBase8 = objXMLNode5.ChildNodes
                                                                strFieldname = objXMLNode5.Name

                                                                If strFieldname = "#text" Then
                                                                Else
                                                                    If strFieldname = "PartyIdentification" Then

                                                                        For Each objXMLNode6 As Xml.XmlNode In xmlBase8
                                                                            strFieldname = objXMLNode6.Name

                                                                            If strFieldname = "#text" Then
                                                                            Else
                                                                                If strFieldname = "ID" Then
                                                                                    objParty.PartyCRNumber = objXMLNode5.InnerText.Trim
                                                                                End If
                                                                            End If
                                                                        Next

                                                                    ElseIf strFieldname = "PartyName" Then

                                                                        For Each objXMLNode6 As Xml.XmlNode In xmlBase8
                                                                            strFieldname = objXMLNode6.Name

                                                                            If strFieldname = "#text" Then
                                                                            Else
                                                                                If strFieldname = "Name" Then
                                                                                    ' Manufacturer names use 35-character slots, and
                                                                                    ' only two Name elements are used.
                                                                                    If Len(objParty.PartyName1) <= 0 Then
                                                                                        If Len(objXMLNode6.InnerText.Trim) > 35 Then
                                                                                            objParty.PartyName1 = Mid(objXMLNode6.InnerText.Trim, 1, 35)
                                                                                        Else
                                                                                            objParty.PartyName1 = objXMLNode6.InnerText.Trim
                                                                                        End If
                                                                                    ElseIf Len(objParty.PartyName2) <= 0 Then
                                                                                        If Len(objXMLNode6.InnerText.Trim) > 35 Then
                                                                                            objParty.PartyName2 = Mid(objXMLNode6.InnerText.Trim, 36, 35)
                                                                                        Else
                                                                                            objParty.PartyName2 = objXMLNode6.InnerText.Trim
                                                                                        End If
                                                                                    End If
                                                                                End If
                                                                            End If
                                                                        Next
                                                                    End If
                                                                End If
                                                            Next

                                                        ElseIf strFieldname = "AddressLine" Then

                                                            For Each objXMLNode5 As Xml.XmlNode In xmlBase7
                                                                strFieldname = objXMLNode5.Name

                                                                Select Case strFieldname
                                                                    Case "Line"

                                                                        ' The first two Line elements become the two address
                                                                        ' lines, and later ones are ignored. A Line with
                                                                        ' empty text leaves its slot open for the next Line.
                                                                        If Len(objParty.PartyAddress1) <= 0 Then
                                                                            objParty.PartyAddress1 = objXMLNode5.InnerText.Trim
                                                                        ElseIf Len(objParty.PartyAddress2) <= 0 Then
                                                                            objParty.PartyAddress2 = objXMLNode5.InnerText.Trim
                                                                        End If

                                                                    Case "CityName"

                                                                        objParty.CityName = objXMLNode5.InnerText.Trim


                                                                    Case "CountrySubentityCode"

                                                                        objParty.CountrySubentityCode = objXMLNode5.InnerText.Trim

                                                                    Case "CountrySubentity"

                                                                        objParty.CountrySubentity = objXMLNode5.InnerText.Trim

                                                                    Case "PostalZone"

                                                                        objParty.PostalZone = objXMLNode5.InnerText.Trim

                                                                    Case "CountryCode"

                                                                        objParty.CountryCode = objXMLNode5.InnerText.Trim

                                                                End Select

                                                            Next

                                                        End If
                                                    End If
                                                Next

                                                objOutward.Parties.Add(objParty)

                                            End If
                                        End If
                                    Next

                                ElseIf strFieldname = "Licence" Then

                                    ' intPos7 starts at 1 and is never zeroed. In one call the
                                    ' first licence therefore gets SequenceNumber 2, and at
                                    ' most four licences are stored, for counter values 1 to
                                    ' 4. Later Licence elements are counted but not stored.
                                    If intPos7 < 5 Then
                                        ' The licence is appended and then addressed as Count - 1,
                                        ' so the row written is always the one just added,
                                        ' whatever intPos7 holds. intPos7 only limits and numbers
                                        ' the rows.
                                        objOutward.Licences.Add(New TradEPermit.UC.Licence())
                                        objOutward.Licences(objOutward.Licences.Count - 1).JobNumber = strJobNumber
                                        objOutward.Licences(objOutward.Licences.Count - 1).CRNumber = strCRNumber
                                        objOutward.Licences(objOutward.Licences.Count - 1).UserID = strUserID
                                        ' InnerText covers the whole Licence element, so the
                                        ' text of any child elements is joined into IDNumber.
                                        objOutward.Licences(objOutward.Licences.Count - 1).IDNumber = objXMLNode2.InnerText.Trim
                                        ' Worked: four Licence elements are stored with
                                        ' SequenceNumber 2, 3, 4 and 5, and a fifth is skipped.
                                        objOutward.Licences(objOutward.Licences.Count - 1).SequenceNumber = intPos7 + 1
                                    Else

                                    End If

                                    intPos7 = intPos7 + 1

                                ElseIf strFieldname = "SupportingDocumentReference" Then

                                    ' intPos5 is never zeroed in this method, so at most ten
                                    ' supporting document references are stored per call,
                                    ' numbered 1 to 10.
                                    If intPos5 < 10 Then

                                        ' A fresh reference object is built for each stored
                                        ' element, and it is added only after its children have
                                        ' been read.
                                        Dim objSupportingDocRef As New TradEPermit.UC.SupportingDocRef

                                        objSupportingDocRef.JobNumber = strJobNumber
                                        objSupportingDocRef.CRNumber = strCRNumber
                                        objSupportingDocRef.UserID = strUserID
                                        ' Numbering is by position among stored references, and
                                        ' the first gets 1. Worked: the tenth gets 10, and an
                                        ' eleventh SupportingDocumentReference is skipped.
                                        objSupportingDocRef.SequenceNumber = intPos5 + 1

                                        For Each objXMLNode3 As Xml.XmlNode In xmlBase5
                                            xmlBase6 = objXMLNode3.ChildNodes
                                            strFieldname = objXMLNode3.Name

                                            If strFieldname = "#text" Then
                                            Else

                                                ' Only DocumentID and Filename are read. A repeat
                                                ' keeps the last value, and other children are
                                                ' ignored.
                                                If strFieldname = "DocumentID" Then

                                                    objSupportingDocRef.DocumentID = objXMLNode3.InnerText.Trim

                                                ElseIf strFieldname = "Filename" Then

                                                    ' The element name Filename and the property
                                                    ' FileName differ only in case. The comparison is
                                                    ' exact, so an element spelt FileName would not be
                                                    ' read.
                                                    objSupportingDocRef.FileName = objXMLNode3.InnerText.Trim

                                                End If

                                            End If

                                        Next

                                        ' The reference is added after its children are read,
                                        ' so it goes into the list even when DocumentID or
                                        ' Filename is absent.
                                        objOutward.SupportingDocRefs.Add(objSupportingDocRef)

                                        intPos5 = intPos5 + 1

                                    Else

                                    End If

                                ElseIf strFieldname = "Item" Then

                                    ' Items(intPos1) addresses the entry just added only while
                                    ' intPos1 equals Items.Count - 1. That holds when the list
                                    ' starts empty and one Outward element is parsed, because
                                    ' intPos1 is zeroed at the end of each Outward element.
                                    If intPos1 < 50 Then
                                    objOutward.Items.Add(New TradEPermit.UC.Item())
                                    ' The keys are copied onto the item row before its children
                                    ' are read. SequenceNumber starts as the item's position, for
                                    ' example 3 for the third stored Item, until an
                                    ' ItemSequenceNumeric replaces it.
                                    objOutward.Items(intPos1).JobNumber = strJobNumber
                                    objOutward.Items(intPos1).CRNumber = strCRNumber
                                    objOutward.Items(intPos1).UserID = strUserID
                                    objOutward.Items(intPos1).SequenceNumber = intPos1 + 1

                                    ' An Item is added and read only while intPos1 is below 50.
                                    ' intPos1 advances only inside this branch, in the counter
                                    ' reset after the item.

                                        For Each objXMLNode3 As Xml.XmlNode In xmlBase5
                                            ' Item children either set item fields directly or add
                                            ' rows to the item's child lists.
                                            xmlBase6 = objXMLNode3.ChildNodes
                                            strFieldname = objXMLNode3.Name

                                            If strFieldname = "#text" Then

                                            Else
                                                If strFieldname = "ItemSequenceNumeric" Then

                                                    ' This replaces the position-based SequenceNumber
                                                    ' set when the item was added. Convert.ToInt32
                                                    ' throws on empty or non-integer text.
                                                    objOutward.Items(intPos1).SequenceNumber = Convert.ToInt32(objXMLNode3.InnerText.Trim)
                                                ElseIf strFieldname = "ItemHarmonizedSystemCode" Then

                                                    objOutward.Items(intPos1).HSCode = objXMLNode3.InnerText.Trim

                                                ElseIf strFieldname = "GoodsDescription" Then

                                                    ' Each GoodsDescription element adds its own
                                                    ' ItemDescription row, with intPos9 as its index and
                                                    ' intPos9 + 1 as its SequenceNumber. intPos9 is
                                                    ' zeroed after each item, so this numbering restarts
                                                    ' at 1 for every item.
                                                    objOutward.Items(intPos1).ItemDescriptions.Add(New TradEPermit.UC.ItemDescription())
                                                    ' Goods descriptions are typed GDS, which separates
                                                    ' them from the certificate descriptions typed CDS
                                                    ' under ItemCertificate.
                                                    objOutward.Items(intPos1).ItemDescriptions(intPos9).DescriptionType = "GDS"
                                                    objOutward.Items(intPos1).ItemDescriptions(intPos9).JobNumber = strJobNumber
                                                    objOutward.Items(intPos1).ItemDescriptions(intPos9).CRNumber = strCRNumber
                                                    objOutward.Items(intPos1).ItemDescriptions(intPos9).UserID = strUserID
                                                    ' ItemNumber is the 1-based position of the Item
                                                    ' element in the document, not the
                                                    ' ItemSequenceNumeric value. Child rows stay tied to
                                                    ' that position even if the sender numbers items
                                                    ' differently.
                                                    objOutward.Items(intPos1).ItemDescriptions(intPos9).ItemNumber = intPos1 + 1

                                                    ' The goods description is cut into 50-character
                                                    ' pieces across Description1 to Description11:
                                                    ' characters 1 to 50, 51 to 100, and so on up to 501
                                                    ' to 550. Anything past character 550 is not stored.
                                                    ' Worked: a 120-character text puts 1 to 50 in
                                                    ' Description1, 51 to 100 in Description2 and 101 to
                                                    ' 120 in Description3, and leaves Description4
                                                    ' onward empty.
                                                    If Len(objOutward.Items(intPos1).ItemDescriptions(intPos9).Description1) <= 0 Then

                                                        ' SequenceNumber is set inside each slot test to the
                                                        ' same value, intPos9 + 1, so the row is numbered
                                                        ' whichever slots are empty. Worked: the second
                                                        ' GoodsDescription of an item gets SequenceNumber 2.
                                                        objOutward.Items(intPos1).ItemDescriptions(intPos9).SequenceNumber = intPos9 + 1

                                                        If Len(objXMLNode3.InnerText.Trim) > 50 Then
                                                            objOutward.Items(intPos1).ItemDescriptions(intPos9).Description1 = Mid(objXMLNode3.InnerText.Trim, 1, 50)
                                                        Else
                                                            objOutward.Items(intPos1).ItemDescriptions(intPos9).Description1 = objXMLNode3.InnerText.Trim
                                                        End If

                                                    End If

                                                    ' Each later slot is filled only when the text is
                                                    ' longer than that slot's start offset minus one.
                                                    ' Short text therefore leaves the upper slots
                                                    ' untouched rather than assigning empty strings to
                                                    ' them.
                                                    If Len(objOutward.Items(intPos1).ItemDescriptions(intPos9).Description2) <= 0 Then

                                                        objOutward.Items(intPos1).ItemDescriptions(intPos9).SequenceNumber = intPos9 + 1

                                                        If Len(objXMLNode3.InnerText.Trim) > 50 Then
                                                            objOutward.Items(intPos1).ItemDescriptions(intPos9).Description2 = Mid(objXMLNode3.InnerText.Trim, 51, 50)
                                                        End If
                                                    End If

                                                    If Len(objOutward.Items(intPos1).ItemDescriptions(intPos9).Description3) <= 0 Then

                                                        objOutward.Items(intPos1).ItemDescriptions(intPos9).SequenceNumber = intPos9 + 1

                                                        If Len(objXMLNode3.InnerText.Trim) > 100 Then
                                                            objOutward.Items(intPos1).ItemDescriptions(intPos9).Description3 = Mid(objXMLNode3.InnerText.Trim, 101, 50)
                                                        End If
                                                    End If

                                                    If Len(objOutward.Items(intPos1).ItemDescriptions(intPos9).Description4) <= 0 Then

                                                        objOutward.Items(intPos1).ItemDescriptions(intPos9).SequenceNumber = intPos9 + 1

                                                        If Len(objXMLNode3.InnerText.Trim) > 150 Then
                                                            objOutward.Items(intPos1).ItemDescriptions(intPos9).Description4 = Mid(objXMLNode3.InnerText.Trim, 151, 50)
                                                        End If
                                                    End If

                                                    If Len(objOutward.Items(intPos1).ItemDescriptions(intPos9).Description5) <= 0 Then

                                                        objOutward.Items(intPos1).ItemDescriptions(intPos9).SequenceNumber = intPos9 + 1

                                                        If Len(objXMLNode3.InnerText.Trim) > 200 Then
                                                            objOutward.Items(intPos1).ItemDescriptions(intPos9).Description5 = Mid(objXMLNode3.InnerText.Trim, 201, 50)
                                                        End If
                                                    End If

                                                    If Len(objOutward.Items(intPos1).ItemDescriptions(intPos9).Description6) <= 0 Then

                                                        objOutward.Items(intPos1).ItemDescriptions(intPos9).SequenceNumber = intPos9 + 1

                                                        If Len(objXMLNode3.InnerText.Trim) > 250 Then
                                                            objOutward.Items(intPos1).ItemDescriptions(intPos9).Description6 = Mid(objXMLNode3.InnerText.Trim, 251, 50)
                                                        End If
                                                    End If

                                                    If Len(objOutward.Items(intPos1).ItemDescriptions(intPos9).Description7) <= 0 Then

                                                        objOutward.Items(intPos1).ItemDescriptions(intPos9).SequenceNumber = intPos9 + 1

                                                        If Len(objXMLNode3.InnerText.Trim) > 300 Then
                                                            objOutward.Items(intPos1).ItemDescriptions(intPos9).Description7 = Mid(objXMLNode3.InnerText.Trim, 301, 50)
                                                        End If
                                                    End If

                                                    If Len(objOutward.Items(intPos1).ItemDescriptions(intPos9).Description8) <= 0 Then

                                                        objOutward.Items(intPos1).ItemDescriptions(intPos9).SequenceNumber = intPos9 + 1

                                                        If Len(objXMLNode3.InnerText.Trim) > 350 Then
                                                            objOutward.Items(intPos1).ItemDescriptions(intPos9).Description8 = Mid(objXMLNode3.InnerText.Trim, 351, 50)
                                                        End If
                                                    End If

                                                    If Len(objOutward.Items(intPos1).ItemDescriptions(intPos9).Description9) <= 0 Then

                                                        objOutward.Items(intPos1).ItemDescriptions(intPos9).SequenceNumber = intPos9 + 1

                                                        If Len(objXMLNode3.InnerText.Trim) > 400 Then
                                                            objOutward.Items(intPos1).ItemDescriptions(intPos9).Description9 = Mid(objXMLNode3.InnerText.Trim, 401, 50)
                                                        End If
                                                    End If

                                                    If Len(objOutward.Items(intPos1).ItemDescriptions(intPos9).Description10) <= 0 Then

                                                        objOutward.Items(intPos1).ItemDescriptions(intPos9).SequenceNumber = intPos9 + 1

                                                        If Len(objXMLNode3.InnerText.Trim) > 450 Then
                                                            objOutward.Items(intPos1).ItemDescriptions(intPos9).Description10 = Mid(objXMLNode3.InnerText.Trim, 451, 50)
                                                        End If
                                                    End If

                                                    If Len(objOutward.Items(intPos1).ItemDescriptions(intPos9).Description11) <= 0 Then

                                                        objOutward.Items(intPos1).ItemDescriptions(intPos9).SequenceNumber = intPos9 + 1

                                                        If Len(objXMLNode3.InnerText.Trim) > 500 Then
                                                            objOutward.Items(intPos1).ItemDescriptions(intPos9).Description11 = Mid(objXMLNode3.InnerText.Trim, 501, 50)
                                                        End If
                                                    End If

                                                    ' Advancing intPos9 after the slots are filled keeps
                                                    ' it equal to the number of description rows in this
                                                    ' item, so the next GoodsDescription gets its own
                                                    ' row.
                                                    intPos9 = intPos9 + 1

                                                ElseIf strFieldname = "ItemQuantity" Then

                                                    For Each objXMLNode4 As Xml.XmlNode In xmlBase6
                                                        xmlBase7 = objXMLNode4.ChildNodes
                                                        strFieldname = objXMLNode4.Name

                                                        If strFieldname = "#text" Then
                                                        Else
                                                            If strFieldname = "HarmonizedSystemQuantity" Then
                                                                ' A repeated HarmonizedSystemQuantity overwrites the
                                                                ' number. The unit is replaced only when the later
                                                                ' element also has unitCode as its first attribute,
                                                                ' so an earlier unit can survive with a later
                                                                ' number.
                                                                objOutward.Items(intPos1).ItemQuantity = Convert.ToDouble(objXMLNode4.InnerText.Trim)
                                                                ' Attributes(0) assumes the unit code is the first
                                                                ' attribute. If the element has no attributes, or
                                                                ' the first attribute is something else, the unit
                                                                ' is left unset even when unitCode appears later.
                                                                If objXMLNode4.Attributes.Count > 0 AndAlso objXMLNode4.Attributes(0).Name = "unitCode" Then
                                                                    objOutward.Items(intPos1).ItemUOM = objXMLNode4.Attributes(0).Value
                                                                End If
                                                            ElseIf strFieldname = "TotalDutiableQuantity" Then
                                                                objOutward.Items(intPos1).TotalDutiableQuantity = Convert.ToDouble(objXMLNode4.InnerText.Trim)
                                                                If objXMLNode4.Attributes.Count > 0 AndAlso objXMLNode4.Attributes(0).Name = "unitCode" Then
                                                                    objOutward.Items(intPos1).TotalDutiableUOM = objXMLNode4.Attributes(0).Value
                                                                End If
                                                            ElseIf strFieldname = "DutiableQuantity" Then
                                                                objOutward.Items(intPos1).DutiableQuantity = Convert.ToDouble(objXMLNode4.InnerText.Trim)
                                                                If objXMLNode4.Attributes.Count > 0 AndAlso objXMLNode4.Attributes(0).Name = "unitCode" Then
                                                                    objOutward.Items(intPos1).DutiableUOM = objXMLNode4.Attributes(0).Value
                                                                End If
                                                            ElseIf strFieldname = "AlcoholPercent" Then
                                                                ' AlcoholPercent has no unit, and only its number is
                                                                ' read.
                                                                objOutward.Items(intPos1).AlcoholPercentQuantity = Convert.ToDouble(objXMLNode4.InnerText.Trim)
                                                            End If
                                                        End If
                                                    Next

                                                ElseIf strFieldname = "OriginCountry" Then

                                                    objOutward.Items(intPos1).CountryOrigin = objXMLNode3.InnerText.Trim


                                                ElseIf strFieldname = "TransactionValue" Then

                                                    For Each objXMLNode4 As Xml.XmlNode In xmlBase6
                                                        ' Only ItemCIFFOBValue is read from
                                                        ' TransactionValue. If it repeats, the last one
                                                        ' wins.
                                                        If objXMLNode4.Name = "ItemCIFFOBValue" Then
                                                            objOutward.Items(intPos1).CIFFOBAmount = Convert.ToDouble(objXMLNode4.InnerText.Trim)
                                                        End If
                                                    Next

                                                ElseIf strFieldname = "CASCProduct" Then

                                                    ' At most five CASCProduct elements are read per
                                                    ' item. intPos2 is zeroed at the end of every item,
                                                    ' so this limit applies to each item separately.
                                                    If intPos2 < 5 Then

                                                        ' The product row is indexed by intPos2, which
                                                        ' equals the number of product rows already in this
                                                        ' item. It is zero when an item starts, because
                                                        ' every section that uses it zeroes it on exit.
                                                        objOutward.Items(intPos1).ItemCASCProducts.Add(New TradEPermit.UC.ItemCASCProduct())
                                                        objOutward.Items(intPos1).ItemCASCProducts(intPos2).JobNumber = strJobNumber
                                                        objOutward.Items(intPos1).ItemCASCProducts(intPos2).CRNumber = strCRNumber
                                                        objOutward.Items(intPos1).ItemCASCProducts(intPos2).UserID = strUserID
                                                        ' ItemNumber ties the product to the item's
                                                        ' position, intPos1 + 1, and SequenceNumber numbers
                                                        ' the product within the item. Worked: the second
                                                        ' CASCProduct of the fourth stored item gets
                                                        ' ItemNumber 4 and SequenceNumber 2.
                                                        objOutward.Items(intPos1).ItemCASCProducts(intPos2).ItemNumber = intPos1 + 1
                                                        objOutward.Items(intPos1).ItemCASCProducts(intPos2).SequenceNumber = intPos2 + 1

                                                        For Each objXMLNode4 As Xml.XmlNode In xmlBase6
                                                            xmlBase7 = objXMLNode4.ChildNodes
                                                            strFieldname = objXMLNode4.Name

                                                            If strFieldname = "#text" Then
                                                            Else
                                                                If strFieldname = "CASCProductCode" Then

                                                                    objOutward.Items(intPos1).ItemCASCProducts(intPos2).CASCProductCode = objXMLNode4.InnerText.Trim

                                                                ElseIf strFieldname = "CASCProductQuantity" Then

                                                                    objOutward.Items(intPos1).ItemCASCProducts(intPos2).CASCProductQuantity = Convert.ToDouble(objXMLNode4.InnerText.Trim)
                                                                    If objXMLNode4.Attributes.Count > 0 AndAlso objXMLNode4.Attributes(0).Name = "unitCode" Then
                                                                        objOutward.Items(intPos1).ItemCASCProducts(intPos2).CASCProductUOM = objXMLNode4.Attributes(0).Value
                                                                    End If
                                                                ElseIf strFieldname = "AdditionalCASCIdentification" Then

                                                                    ' At most 50 AdditionalCASCIdentification elements
                                                                    ' are stored per product. intPos3 is zeroed after
                                                                    ' each product, after each ItemCertificate and at
                                                                    ' the end of each item.
                                                                    If intPos3 < 50 Then

                                                                        objOutward.Items(intPos1).ItemCASCProducts(intPos2).ItemCASCProductAdditionals.Add(New TradEPermit.UC.ItemCASCProductAdditional())
                                                                        For Each objXMLNode5 As Xml.XmlNode In xmlBase7
                                                                            xmlBase8 = objXMLNode5.ChildNodes
                                                                            strFieldname = objXMLNode5.Name

                                                                            ' The keys, numbers and product code are written on
                                                                            ' every child node of the additional identification,
                                                                            ' text nodes included, before the name test. They
                                                                            ' hold the same values however many children there
                                                                            ' are.
                                                                            objOutward.Items(intPos1).ItemCASCProducts(intPos2).ItemCASCProductAdditionals(intPos3).JobNumber = strJobNumber
                                                                            objOutward.Items(intPos1).ItemCASCProducts(intPos2).ItemCASCProductAdditionals(intPos3).CRNumber = strCRNumber
                                                                            objOutward.Items(intPos1).ItemCASCProducts(intPos2).ItemCASCProductAdditionals(intPos3).UserID = strUserID
                                                                            objOutward.Items(intPos1).ItemCASCProducts(intPos2).ItemCASCProductAdditionals(intPos3).ItemNumber = intPos1 + 1
                                                                            ' SequenceNumber repeats the parent product's number
                                                                            ' and AdditionalSequenceNumber is this row's own
                                                                            ' number. That lets each additional row be joined
                                                                            ' back to its CASC product and item.
                                                                            objOutward.Items(intPos1).ItemCASCProducts(intPos2).ItemCASCProductAdditionals(intPos3).SequenceNumber = intPos2 + 1
                                                                            ' Worked: the third additional identification under
                                                                            ' the second product of the first item gets
                                                                            ' ItemNumber 1, SequenceNumber 2 and
                                                                            ' AdditionalSequenceNumber 3.
                                                                            objOutward.Items(intPos1).ItemCASCProducts(intPos2).ItemCASCProductAdditionals(intPos3).AdditionalSequenceNumber = intPos3 + 1
                                                                            ' The product code is copied from the parent entry.
                                                                            ' CASCProductCode therefore has to appear before
                                                                            ' AdditionalCASCIdentification inside the
                                                                            ' CASCProduct element for the code to be carried
                                                                            ' into the additional rows.
                                                                            objOutward.Items(intPos1).ItemCASCProducts(intPos2).ItemCASCProductAdditionals(intPos3).CASCProductCode = objOutward.Items(intPos1).ItemCASCProducts(intPos2).CASCProductCode.Trim

                                                                            ' Text nodes stop here. The three codes come from
                                                                            ' CASCCodeOne, CASCCodeTwo and CASCCodeThree, and a
                                                                            ' repeated one keeps the last value.
                                                                            If strFieldname <> "#text" Then

                                                                                If strFieldname = "CASCCodeOne" Then

                                                                                    objOutward.Items(intPos1).ItemCASCProducts(intPos2).ItemCASCProductAdditionals(intPos3).CASCCodeOne = objXMLNode5.InnerText.Trim
                                                                                ElseIf strFieldname = "CASCCodeTwo" Then

                                                                                    objOutward.Items(intPos1).ItemCASCProducts(intPos2).ItemCASCProductAdditionals(intPos3).CASCCodeTwo = objXMLNode5.InnerText.Trim

                                                                                ElseIf strFieldname = "CASCCodeThree" Then

                                                                                    objOutward.Items(intPos1).ItemCASCProducts(intPos2).ItemCASCProductAdditionals(intPos3).CASCCodeThree = objXMLNode5.InnerText.Trim

                                                                                End If

                                                                            End If

                                                                        Next

                                                                        ' The counter advances after the row is built.
                                                                        ' EndUseDescription reads intPos3 - 1 to reach that
                                                                        ' row.
                                                                        intPos3 = intPos3 + 1

                                                                    End If

                                                                ElseIf strFieldname = "EndUseDescription" Then

                                                                    ' The end use goes to the additional identification read
                                                                    ' just before it.
                                                                    For Each objXMLNode5 As Xml.XmlNode In xmlBase7
                                                                        strFieldname = objXMLNode5.Name

                                                                        ' intPos3 > 0 means an additional identification has
                                                                        ' been stored for this product, and without one
                                                                        ' every EndUseLine is dropped. Only the first
                                                                        ' non-empty EndUseLine is kept for a row, because
                                                                        ' later ones find EndUseDescription1 already filled.
                                                                        If strFieldname = "EndUseLine" AndAlso intPos3 > 0 Then
                                                                            If Len(objOutward.Items(intPos1).ItemCASCProducts(intPos2).ItemCASCProductAdditionals(intPos3 - 1).EndUseDescription1) <= 0 Then
                                                                                objOutward.Items(intPos1).ItemCASCProducts(intPos2).ItemCASCProductAdditionals(intPos3 - 1).EndUseDescription1 = objXMLNode5.InnerText.Trim
                                                                            End If
                                                                        End If
                                                                    Next

                                                                End If
                                                            End If
                                                        Next

                                                        intPos2 = intPos2 + 1
                                                        ' This restarts the additional-identification
                                                        ' counter so the next CASC product's rows number
                                                        ' from 1.
                                                        intPos3 = 0

                                                    End If

                                                ElseIf strFieldname = "BrandName" Then

                                                    objOutward.Items(intPos1).BrandName = objXMLNode3.InnerText.Trim

                                                ElseIf strFieldname = "ModelDescription" Then

                                                    objOutward.Items(intPos1).ModelDescription = objXMLNode3.InnerText.Trim

                                                ElseIf strFieldname = "DangerousGoodsIndicator" Then

                                                    ' Only the exact lowercase text "true" sets the flag
                                                    ' to "Y". "True", "1" or "false" leave
                                                    ' DangerousGoodsIndicator as it was, and it is never
                                                    ' set to "N" here.
                                                    If objXMLNode3.InnerText.Trim = "true" Then
                                                        objOutward.Items(intPos1).DangerousGoodsIndicator = "Y"
                                                    End If

                                                ElseIf strFieldname = "PackingDescription" Then

                                                    ' PackingDescription holds up to four pack levels.
                                                    ' Each is parsed as a whole number, with an optional
                                                    ' unit taken from its first attribute, and unknown
                                                    ' children are ignored.
                                                    For Each objXMLNode4 As Xml.XmlNode In xmlBase6

                                                        strFieldname = objXMLNode4.Name

                                                        If strFieldname = "#text" Then
                                                        Else
                                                            If strFieldname = "OuterPackQuantity" Then
                                                                ' The pack quantities are whole numbers, so decimal
                                                                ' or empty text throws. The unit attribute follows
                                                                ' the same first-attribute rule as the item
                                                                ' quantities.
                                                                objOutward.Items(intPos1).OuterPackQuantity = Convert.ToInt32(objXMLNode4.InnerText.Trim)
                                                                If objXMLNode4.Attributes.Count > 0 AndAlso objXMLNode4.Attributes(0).Name = "unitCode" Then
                                                                    objOutward.Items(intPos1).OuterPackUOM = objXMLNode4.Attributes(0).Value
                                                                End If
                                                            ElseIf strFieldname = "InPackQuantity" Then
                                                                objOutward.Items(intPos1).InPackQuantity = Convert.ToInt32(objXMLNode4.InnerText.Trim)
                                                                If objXMLNode4.Attributes.Count > 0 AndAlso objXMLNode4.Attributes(0).Name = "unitCode" Then
                                                                    objOutward.Items(intPos1).InPackUOM = objXMLNode4.Attributes(0).Value
                                                                End If
                                                            ElseIf strFieldname = "InnerPackQuantity" Then
                                                                objOutward.Items(intPos1).InnerPackQuantity = Convert.ToInt32(objXMLNode4.InnerText.Trim)
                                                                If objXMLNode4.Attributes.Count > 0 AndAlso objXMLNode4.Attributes(0).Name = "unitCode" Then
                                                                    objOutward.Items(intPos1).InnerPackUOM = objXMLNode4.Attributes(0).Value
                                                                End If
                                                            ElseIf strFieldname = "InmostPackQuantity" Then
                                                                objOutward.Items(intPos1).InmostPackQuantity = Convert.ToInt32(objXMLNode4.InnerText.Trim)
                                                                If objXMLNode4.Attributes.Count > 0 AndAlso objXMLNode4.Attributes(0).Name = "unitCode" Then
                                                                    objOutward.Items(intPos1).InmostPackUOM = objXMLNode4.Attributes(0).Value
                                                                End If
                                                            End If
                                                        End If

                                                    Next

                                                ElseIf strFieldname = "ShippingMarksInformation" Then

                                                    ' At most 31 ShippingMarksInformation blocks are
                                                    ' read per item. intPos4 counts blocks, not the
                                                    ' ShippingMarks elements inside them.
                                                    If intPos4 < 31 Then

                                                        For Each objXMLNode4 As Xml.XmlNode In xmlBase6
                                                            strFieldname = objXMLNode4.Name

                                                            If strFieldname = "#text" Then
                                                            Else
                                                                If strFieldname = "ShippingMarks" Then

                                                                    objOutward.Items(intPos1).ItemMarksAndNumbers.Add(New TradEPermit.UC.ItemMarksAndNumbers())
                                                                    objOutward.Items(intPos1).ItemMarksAndNumbers(intPos4).JobNumber = strJobNumber
                                                                    objOutward.Items(intPos1).ItemMarksAndNumbers(intPos4).CRNumber = strCRNumber
                                                                    objOutward.Items(intPos1).ItemMarksAndNumbers(intPos4).UserID = strUserID
                                                                    objOutward.Items(intPos1).ItemMarksAndNumbers(intPos4).ItemNumber = intPos1 + 1
                                                                    objOutward.Items(intPos1).ItemMarksAndNumbers(intPos4).SequenceNumber = intPos4 + 1
                                                                    objOutward.Items(intPos1).ItemMarksAndNumbers(intPos4).MarksAndNumbers = objXMLNode4.InnerText.Trim

                                                                End If
                                                            End If
                                                        Next

                                                        ' intPos4 advances once per ShippingMarksInformation
                                                        ' block, whether or not the block held a
                                                        ' ShippingMarks child, and it is zeroed when the
                                                        ' item ends.
                                                        intPos4 = intPos4 + 1

                                                    End If

                                                ElseIf strFieldname = "LotIdentification" Then

                                                    ' LotIdentification has no text-node test, but only
                                                    ' the three named children are matched, so text
                                                    ' nodes are ignored all the same. A repeat keeps the
                                                    ' last value.
                                                    For Each objXMLNode4 As Xml.XmlNode In xmlBase6
                                                        strFieldname = objXMLNode4.Name

                                                        If strFieldname = "CurrentLotNumber" Then
                                                            objOutward.Items(intPos1).CurrentLotNumber = objXMLNode4.InnerText.Trim
                                                        ElseIf strFieldname = "PreviousLotNumber" Then
                                                            objOutward.Items(intPos1).PreviousLotNumber = objXMLNode4.InnerText.Trim
                                                        ElseIf strFieldname = "Marking" Then
                                                            objOutward.Items(intPos1).Marking = objXMLNode4.InnerText.Trim
                                                        End If

                                                    Next


                                                ElseIf strFieldname = "InHAWBHUCRHBLNumber" Then

                                                    objOutward.Items(intPos1).InHAWBHUCRHBLNumber = objXMLNode3.InnerText.Trim

                                                ElseIf strFieldname = "OutHAWBHUCRHBLNumber" Then

                                                    objOutward.Items(intPos1).OutHAWBHUCRHBLNumber = objXMLNode3.InnerText.Trim

                                                ElseIf strFieldname = "ItemCertificate" Then

                                                    ' ItemCertificate fills the item's ItemCertificate
                                                    ' object rather than adding a new one. A second
                                                    ' ItemCertificate element in the same item writes
                                                    ' its scalar values into the same object.
                                                    For Each objXMLNode4 As Xml.XmlNode In xmlBase6
                                                        xmlBase7 = objXMLNode4.ChildNodes
                                                        strFieldname = objXMLNode4.Name

                                                        If strFieldname = "#text" Then
                                                        Else
                                                            If strFieldname = "ItemCertificateQuantity" Then
                                                                objOutward.Items(intPos1).ItemCertificate.ItemCertificateQuantity = Convert.ToDouble(objXMLNode4.InnerText.Trim)
                                                                If objXMLNode4.Attributes.Count > 0 AndAlso objXMLNode4.Attributes(0).Name = "unitCode" Then
                                                                    objOutward.Items(intPos1).ItemCertificate.ItemCertificateUOM = objXMLNode4.Attributes(0).Value
                                                                End If
                                                            ElseIf strFieldname = "ItemValue" Then
                                                                objOutward.Items(intPos1).ItemCertificate.ItemValue = Convert.ToDouble(objXMLNode4.InnerText.Trim)
                                                            ElseIf strFieldname = "ItemCertificateDescription" Then

                                                                ' At most ten ItemCertificateDescription elements
                                                                ' are read per ItemCertificate. intPos3 is zeroed
                                                                ' after the ItemCertificate loop, so the count
                                                                ' starts again for the next one.
                                                                If intPos3 < 10 Then

                                                                    objOutward.Items(intPos1).ItemCertificate.ItemDescriptions.Add(New TradEPermit.UC.ItemCertificateDescription())
                                                                    objOutward.Items(intPos1).ItemCertificate.ItemDescriptions(intPos3).JobNumber = strJobNumber
                                                                    objOutward.Items(intPos1).ItemCertificate.ItemDescriptions(intPos3).CRNumber = strCRNumber
                                                                    objOutward.Items(intPos1).ItemCertificate.ItemDescriptions(intPos3).UserID = strUserID
                                                                    objOutward.Items(intPos1).ItemCertificate.ItemDescriptions(intPos3).DescriptionType = "CDS"
                                                                    objOutward.Items(intPos1).ItemCertificate.ItemDescriptions(intPos3).SequenceNumber = intPos3 + 1
                                                                    ' ItemNumber and SequenceNumber follow the same
                                                                    ' scheme as the goods descriptions: the item's
                                                                    ' position, and the position within this
                                                                    ' ItemCertificate.
                                                                    objOutward.Items(intPos1).ItemCertificate.ItemDescriptions(intPos3).ItemNumber = intPos1 + 1

                                                                    ' Line elements fill Description1 to Description5 in
                                                                    ' order, each going into the first slot still empty,
                                                                    ' and a sixth Line is dropped. A Line with empty
                                                                    ' text leaves its slot empty, so the next Line lands
                                                                    ' in the same slot.
                                                                    For Each objXMLNode5 As Xml.XmlNode In xmlBase7
                                                                        If objXMLNode5.Name.Equals("Line") Then
                                                                            If Len(objOutward.Items(intPos1).ItemCertificate.ItemDescriptions(intPos3).Description1.Trim) = 0 Then
                                                                                objOutward.Items(intPos1).ItemCertificate.ItemDescriptions(intPos3).Description1 = objXMLNode5.InnerText.Trim
                                                                            ElseIf Len(objOutward.Items(intPos1).ItemCertificate.ItemDescriptions(intPos3).Description2.Trim) = 0 Then
                                                                                objOutward.Items(intPos1).ItemCertificate.ItemDescriptions(intPos3).Description2 = objXMLNode5.InnerText.Trim
                                                                            ElseIf Len(objOutward.Items(intPos1).ItemCertificate.ItemDescriptions(intPos3).Description3.Trim) = 0 Then
                                                                                objOutward.Items(intPos1).ItemCertificate.ItemDescriptions(intPos3).Description3 = objXMLNode5.InnerText.Trim
                                                                            ElseIf Len(objOutward.Items(intPos1).ItemCertificate.ItemDescriptions(intPos3).Description4.Trim) = 0 Then
                                                                                objOutward.Items(intPos1).ItemCertificate.ItemDescriptions(intPos3).Description4 = objXMLNode5.InnerText.Trim
                                                                            ElseIf Len(objOutward.Items(intPos1).ItemCertificate.ItemDescriptions(intPos3).Description5.Trim) = 0 Then
                                                                                objOutward.Items(intPos1).ItemCertificate.ItemDescriptions(intPos3).Description5 = objXMLNode5.InnerText.Trim
                                                                            End If
                                                                        End If
                                                                    Next

                                                                    ' The counter advances after the Line elements are
                                                                    ' placed, so the limit of ten counts stored
                                                                    ' descriptions.
                                                                    intPos3 = intPos3 + 1

                                                                Else

                                                                End If

                                                            ElseIf strFieldname = "ManufacturerCostDate" Then
                                                                ' The date is read as yyyyMMdd from the first eight
                                                                ' characters, and anything after them is ignored.
                                                                ' Text that is too short or not numeric throws and
                                                                ' ends the parse.
                                                                objOutward.Items(intPos1).ItemCertificate.ManufacturingCostDate = New Date(Convert.ToInt32(objXMLNode4.InnerText.Trim.Substring(0, 4)), _
                                                                Convert.ToInt32(objXMLNode4.InnerText.Trim.Substring(4, 2)), Convert.ToInt32(objXMLNode4.InnerText.Trim.Substring(6, 2)))
                                                            ElseIf strFieldname = "TextileCategoryCode" Then
                                                                objOutward.Items(intPos1).ItemCertificate.TextileCategoryCode = objXMLNode4.InnerText.Trim
                                                            ElseIf strFieldname = "TextileQuotaQuantity" Then
                                                                objOutward.Items(intPos1).ItemCertificate.TextileQuotaQuantity = Convert.ToDouble(objXMLNode4.InnerText.Trim)
                                                                If objXMLNode4.Attributes.Count > 0 AndAlso objXMLNode4.Attributes(0).Name = "unitCode" Then
                                                                    objOutward.Items(intPos1).ItemCertificate.TextileQuotaUOM = objXMLNode4.Attributes(0).Value
                                                                End If
                                                            ElseIf strFieldname = "ItemInvoiceNumber" Then
                                                                objOutward.Items(intPos1).ItemCertificate.ItemInvoiceNumber = objXMLNode4.InnerText.Trim
                                                            ElseIf strFieldname = "ItemInvoiceDate" Then
                                                                ' The same yyyyMMdd layout as ManufacturerCostDate
                                                                ' applies. Text that is too short or not numeric
                                                                ' throws.
                                                                objOutward.Items(intPos1).ItemCertificate.ItemInvoiceDate = New Date(Convert.ToInt32(objXMLNode4.InnerText.Trim.Substring(0, 4)), _
                                                                Convert.ToInt32(objXMLNode4.InnerText.Trim.Substring(4, 2)), Convert.ToInt32(objXMLNode4.InnerText.Trim.Substring(6, 2)))
                                                            ElseIf strFieldname = "OriginCriterion" Then

                                                                ' Up to three OriginCriterion values are kept, each
                                                                ' in the first slot still empty, and further ones
                                                                ' are ignored. An empty value leaves its slot open
                                                                ' for the next one.
                                                                If Len(objOutward.Items(intPos1).ItemCertificate.OriginCriterion1) = 0 Then

                                                                    objOutward.Items(intPos1).ItemCertificate.OriginCriterion1 = objXMLNode4.InnerText.Trim

                                                                ElseIf Len(objOutward.Items(intPos1).ItemCertificate.OriginCriterion2) = 0 Then

                                                                    objOutward.Items(intPos1).ItemCertificate.OriginCriterion2 = objXMLNode4.InnerText.Trim

                                                                ElseIf Len(objOutward.Items(intPos1).ItemCertificate.OriginCriterion3) = 0 Then

                                                                    objOutward.Items(intPos1).ItemCertificate.OriginCriterion3 = objXMLNode4.InnerText.Trim

                                                                End If

                                                            ElseIf strFieldname = "HarmonizedSystemCode" Then
                                                                ' The certificate keeps its own HS code in
                                                                ' CertificateHSCode, separate from the item's HSCode
                                                                ' read from ItemHarmonizedSystemCode.
                                                                objOutward.Items(intPos1).ItemCertificate.CertificateHSCode = objXMLNode4.InnerText.Trim
                                                            ElseIf strFieldname = "ContentPercent" Then
                                                                ' ContentPercent is a whole number, so fractional
                                                                ' text throws, the same as for the certificate's
                                                                ' PreferenceContentPercent.
                                                                objOutward.Items(intPos1).ItemCertificate.ContentPercent = Convert.ToInt32(objXMLNode4.InnerText.Trim)
                                                            End If
                                                        End If
                                                    Next

                                                    intPos3 = 0

                                                ElseIf strFieldname = "Tariff" Then

                                                    ' Tariff children set the item's preferential code
                                                    ' and three duty groups. Each duty group is a
                                                    ' container whose children are matched by name.
                                                    For Each objXMLNode4 As Xml.XmlNode In xmlBase6
                                                        xmlBase7 = objXMLNode4.ChildNodes
                                                        strFieldname = objXMLNode4.Name

                                                        If strFieldname = "#text" Then
                                                        Else
                                                            ' The string here and the property name are spelled
                                                            ' differently. The comparison is exact and
                                                            ' case-sensitive, so the string has to match the
                                                            ' sender's element name character for character, or
                                                            ' the code is not read.
                                                            If strFieldname = "PerferentialCode" Then
                                                                objOutward.Items(intPos1).PreferentialCode = objXMLNode4.InnerText.Trim
                                                            ElseIf strFieldname = "GoodsAndServicesTax" Then
                                                                For Each objXMLNode5 As Xml.XmlNode In xmlBase7
                                                                    strFieldname = objXMLNode5.Name

                                                                    If strFieldname = "#text" Then
                                                                    Else
                                                                        If strFieldname = "GoodsAndServicesTaxPercent" Then
                                                                            ' The percent is parsed as an integer, so fractional
                                                                            ' text such as "7.5" throws FormatException and ends
                                                                            ' the parse. The amount on the next branch accepts
                                                                            ' decimals.
                                                                            objOutward.Items(intPos1).GoodsServicesTaxPercent = Convert.ToInt32(objXMLNode5.InnerText.Trim)
                                                                        ElseIf strFieldname = "GoodsAndServicesTaxAmount" Then
                                                                            objOutward.Items(intPos1).GoodsServicesTaxAmount = Convert.ToDouble(objXMLNode5.InnerText.Trim)
                                                                        End If
                                                                    End If
                                                                Next
                                                            ElseIf strFieldname = "ExciseDuty" Then
                                                                For Each objXMLNode5 As Xml.XmlNode In xmlBase7
                                                                    strFieldname = objXMLNode5.Name

                                                                    If strFieldname = "#text" Then
                                                                    Else
                                                                        If strFieldname = "DutyRate" Then
                                                                            ' The excise and customs groups share the child
                                                                            ' names DutyRate, DutyRateUnit and DutyAmount, and
                                                                            ' the enclosing element decides which item fields
                                                                            ' receive them.
                                                                            objOutward.Items(intPos1).ExciseDutyRateValue = Convert.ToDouble(objXMLNode5.InnerText.Trim)
                                                                        ElseIf strFieldname = "DutyRateUnit" Then
                                                                            objOutward.Items(intPos1).ExciseDutyRateUOM = objXMLNode5.InnerText.Trim
                                                                        ElseIf strFieldname = "DutyAmount" Then
                                                                            objOutward.Items(intPos1).ExciseDutyRateAmount = Convert.ToDouble(objXMLNode5.InnerText.Trim)
                                                                        End If
                                                                    End If
                                                                Next
                                                            ElseIf strFieldname = "CustomsDuty" Then
                                                                For Each objXMLNode5 As Xml.XmlNode In xmlBase7
                                                                    strFieldname = objXMLNode5.Name

                                                                    If strFieldname = "#text" Then
                                                                    Else
                                                                        If strFieldname = "DutyRate" Then
                                                                            objOutward.Items(intPos1).CustomsDutyRateValue = Convert.ToDouble(objXMLNode5.InnerText.Trim)
                                                                        ElseIf strFieldname = "DutyRateUnit" Then
                                                                            objOutward.Items(intPos1).CustomsDutyRateUOM = objXMLNode5.InnerText.Trim
                                                                        ElseIf strFieldname = "DutyAmount" Then
                                                                            objOutward.Items(intPos1).CustomsDutyRateAmount = Convert.ToDouble(objXMLNode5.InnerText.Trim)
                                                                        End If
                                                                    End If
                                                                Next
                                                            End If
                                                        End If
                                                    Next

                                                End If
                                            End If
                                        Next

                                        ' The per-item counters go back to zero, so CASC
                                        ' products, shipping marks, certificate descriptions
                                        ' and goods descriptions number from 1 within each
                                        ' item. intPos1 then moves on to the index the next
                                        ' item will get.
                                        intPos2 = 0 : intPos3 = 0 : intPos4 = 0 : intPos1 = intPos1 + 1 : intPos9 = 0

                                    End If

                                ElseIf strFieldname = "Summary" Then

                                    ' Summary values are written directly onto the single Summary
                                    ' object. A repeated child overwrites the earlier value, and
                                    ' other children are ignored.
                                    For Each objXMLNode3 As Xml.XmlNode In xmlBase5
                                        xmlBase6 = objXMLNode3.ChildNodes
                                        strFieldname = objXMLNode3.Name

                                        If strFieldname = "#text" Then

                                        Else
                                            If strFieldname = "NumberOfItems" Then

                                                ' The count is taken as sent and is not checked
                                                ' against the number of Item elements parsed.
                                                objOutward.Summary.NumberOfItems = Convert.ToInt32(objXMLNode3.InnerText.Trim)

                                            ElseIf strFieldname = "TotalCIFFOBValue" Then

                                                objOutward.Summary.TotalCIFFOBAmount = Convert.ToDouble(objXMLNode3.InnerText.Trim)

                                            ElseIf strFieldname = "TotalOuterPack" Then

                                                ' The outer-pack total is parsed as a Double, while
                                                ' the per-item pack quantities are whole numbers, so
                                                ' a fractional total is accepted here.
                                                objOutward.Summary.TotalOuterPackValue = Convert.ToDouble(objXMLNode3.InnerText.Trim)
                                                ' The unit is read from the first attribute only,
                                                ' and an element without attributes leaves it
                                                ' unset, as for the item quantities.
                                                If objXMLNode3.Attributes.Count > 0 AndAlso objXMLNode3.Attributes(0).Name = "unitCode" Then
                                                    objOutward.Summary.TotalOuterPackUOM = objXMLNode3.Attributes(0).Value
                                                End If
                                            ElseIf strFieldname = "TotalGrossWeight" Then
                                                objOutward.Summary.TotalGrossWeightValue = Convert.ToDouble(objXMLNode3.InnerText.Trim)
                                                If objXMLNode3.Attributes.Count > 0 AndAlso objXMLNode3.Attributes(0).Name = "unitCode" Then
                                                    objOutward.Summary.TotalGrossWeightUOM = objXMLNode3.Attributes(0).Value
                                                End If
                                            End If
                                        End If

                                    Next
                                End If

                            Next

                            ' The counters are zeroed after an Outward element is finished so
                            ' that the next Outward element indexes from 0.
                            intPos2 = 0
                            intPos6 = 0
                            intPos1 = 0
                            intPos9 = 0
                        End If

                        ' These two run after every named top-level node that is not text, whether
                        ' it is an Outward element or not. A non-Outward element between Outward
                        ' elements therefore also leaves intPos2 at zero.
                        intPos2 = 0
                        intPos6 = 0
                    End If
                End If
            Next

            ' This overrides any MessageType read from CommonAccessReference, so the saved
            ' header always carries "OUTDEC".
            objOutward.Header.MessageType = "OUTDEC"
            ' This is applied again after parsing so that DeclarantID holds the caller's
            ' recipient ID even when the XML has no Header element.
            objOutward.Header.DeclarantID = strRecipientID

            ' The permit ID is stored even when it is empty. TaskID "API" is set only when a
            ' permit ID was passed, so an empty or Nothing ID leaves TaskID as it was.
            objOutward.TradeNetMessage.ReceivedInterchangeNumber = strPermitId
            If Not String.IsNullOrEmpty(strPermitId) Then
                objOutward.TradeNetMessage.TaskID = "API"
            End If

            ' The message record is stamped with fixed values: type OUTDEC, status I, and the
            ' print indicator off.
            objOutward.TradeNetMessage.MessageType = "OUTDEC"
            objOutward.TradeNetMessage.MessageStatus = "I"
            ' The creation time comes from the local clock when the permit is saved, not from
            ' SubmissionDatetime.
            objOutward.TradeNetMessage.DateCreated = Date.Now
            objOutward.TradeNetMessage.PermitPrintIndicator = False

            ' Any exception from Save goes to the catch. The audit trail below is written only
            ' after Save returns.
            objOutward.Save()

            ' A new Reports object is made for this one call and released right after the audit
            ' write.
            rptReports = New CalnoRix.Reports.Reports
            ' If the audit write throws, the permit is already saved, yet the function still
            ' returns False and reports the error.
            rptReports.Write_Audit_Trail(strCRNumber, strUserID, "CreateDeclaration - New", "Save Document References : " & strJobNumber & "/OUTDEC")
            rptReports = Nothing

            ' This is the only place that returns True. Every failure path leaves the
            ' function's default False.
            saveOutward = True

        Catch ex As Exception
            ' strFieldname holds the name of the last element visited, which is often a child
            ' of the element being handled. For example, a non-numeric
            ' HarmonizedSystemQuantity reports that name rather than ItemQuantity. On success
            ' vstrErrorMessage is left untouched, so callers should rely on the return value.
            vstrErrorMessage = "JobNumber:" & strJobNumber & "; Field:" & strFieldname & "; Error: " & ex.Message
        End Try

    End Function

End Class
