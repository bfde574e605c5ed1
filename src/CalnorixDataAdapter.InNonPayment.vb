Partial Public Class CalnorixDataAdapter


#Region "In-Non-Payment Permit Methods"
    ''' <summary>
    ''' Save Treasury Permit Application as Draft
    ''' </summary>
    ''' <param name="objInNonPayment">In-Non-Payment Permit Object</param>
    ''' <param name="strPermitId">Permit Id</param>
    ''' <param name="strUserID">User Id</param>
    ''' <param name="strJobNumber">Job Number</param>
    ''' <param name="strCRNumber">CR Number</param>
    ''' <param name="strRecipientID">Recipient ID</param>
    ''' <param name="xmlBase2">Xml Base2 for In-Non-Payment</param>
    ''' <param name="vstrErrorMessage">ErrorMessage</param>
    ''' <returns>boolean true/false</returns>
    ''' <remarks>Save Treasury Permit Application as Draft</remarks>
    Private Function saveInNonPayment(ByRef objInNonPayment As TradEPermit.UC.InNonPayment, ByVal strPermitId As String, ByVal strUserID As String, _
                              ByVal strJobNumber As String, ByVal strCRNumber As String, ByVal strRecipientID As String, ByVal xmlBase2 As Xml.XmlNodeList, _
                              ByRef vstrErrorMessage As String) As Boolean

        ' Each nodN variable caches the child list of the node at that depth before its Select.
        ' Inner loops therefore walk the children of the node they were entered from. The method
        ' fills the object it receives and never replaces it, even though the object is passed
        ' ByRef.
        Dim nod2ChildNodes As Xml.XmlNodeList
        ' The lists in nod3ChildNodes to nod7ChildNodes are shared by every branch at their depth,
        ' so each loop reassigns its variable on every pass. Each inner loop that reads one of
        ' these lists follows an assignment made for its own parent node in the same pass, so it
        ' never reads a list left over from an earlier branch.
        Dim nod3ChildNodes As Xml.XmlNodeList
        Dim nod4ChildNodes As Xml.XmlNodeList
        Dim nod5ChildNodes As Xml.XmlNodeList
        Dim nod6ChildNodes As Xml.XmlNodeList
        Dim nod7ChildNodes As Xml.XmlNodeList
        ' Several of these counters are used as list indexes right after an Add. Items(intItems),
        ' CargoTransportEquipments(intIndex) and HeaderCustomsProcedureCodes(intIndex) are
        ' examples. The counters start at zero, so these lists must be empty when the method is
        ' called. If a list already holds an entry, the indexed writes go to that old entry while
        ' the newly added one stays unfilled.
        Dim intItems As Integer = 0                 ' used as index for items 
        ' intInvoice counts accepted invoices and is never reset in this method. The cap of 20
        ' therefore covers every Invoice element in the whole input, including invoices under a
        ' second InNonPayment node, and SequenceNumber keeps rising across them.
        Dim intInvoice As Integer = 0
        ' intSupportingDocs is never reset either, so the limit of ten supporting documents and
        ' their 1-based numbering span the whole input rather than one InNonPayment node.
        Dim intSupportingDocs As Integer = 0
        Dim intItemHSCodes As Integer = 0           ' used as index for item harmonized code
        ' intIndex is shared by the Header, Cargo and Item sections. Each section resets it to
        ' zero when it ends, so the next section starts at its first entry.
        Dim intIndex As Integer = 0                 ' used as index for procedure codes, transport equipments and CASC products
        ' intItemCASCProductAdditional indexes the additionals list of the CASC product being
        ' built. It is cleared after each product and again after each item, so the counter is at
        ' 0 whenever a new product begins.
        Dim intItemCASCProductAdditional As Integer = 0
        ' intItemMarksAndNumbers counts the ShippingMarksInformation elements of the current item.
        ' It is both the cap counter and the index for the marks entries, and it restarts at 0 for
        ' each item.
        Dim intItemMarksAndNumbers As Integer = 0   ' used as index for item marksand numbers 
        ' intItemDescription is the position of the next GoodsDescription entry within the current
        ' item's ItemDescriptions. It advances once per GoodsDescription element and restarts at 0
        ' after each item, so the first GoodsDescription of every item is addressed at index 0.
        Dim intItemDescription As Integer = 0
        ' intRemarks serves two Header branches, Remarks and CustomsProcedureCodeInformation. Each
        ' resets it to 0 when it finishes, and the end of the Header resets it again, so neither
        ' branch starts from a count left by the other.
        Dim intRemarks As Integer = 0
        ' intLicences is the only counter that starts at 1 rather than 0. The Licence branch uses
        ' it both for its cap test and to derive SequenceNumber, so changing the start value
        ' shifts both at once.
        Dim intLicences As Integer = 1

        ' blnSuccess starts False. It becomes True only after both Save and the audit entry
        ' complete, so any exception anywhere makes the method return False.
        Dim blnSuccess As Boolean

        ' strErrorField is overwritten every time a node is entered, at any depth. When an
        ' exception is caught, it names the last node reached, which is not always the node whose
        ' value failed. It is Nothing until the first node is seen; VB concatenation treats
        ' Nothing as an empty string, so the error message still builds.
        Dim strErrorField As String

        ' One Try covers parsing, Save and the audit entry. A single unreadable value stops the
        ' rest of the parse and skips Save. Whatever was already written into objInNonPayment
        ' stays there, so the caller is left holding a partly filled object.
        Try
            ' xmlBase2 must not be Nothing. For Each over Nothing raises NullReferenceException,
            ' which the Catch turns into a False return with an empty Field. An empty list runs no
            ' parsing, yet the fixed values below are still set and Save still runs. Several
            ' InNonPayment nodes in the list are merged into the same object, and counters such as
            ' intItems, intInvoice and intLicences carry over from one node to the next.
            For Each nod2 As Xml.XmlNode In xmlBase2
                nod2ChildNodes = nod2.ChildNodes

                ' Nodes with an empty name are skipped entirely.
                If nod2.Name.Length > 0 Then
                    strErrorField = nod2.Name

                    ' Only a top-level InNonPayment node is parsed. Any other named node is passed
                    ' over, though the counter resets after this Select still run for it.
                    Select Case nod2.Name
                        ' Names are compared against XmlNode.Name, which includes any namespace
                        ' prefix. An element written as ns:InNonPayment, or any prefixed element
                        ' below it, matches no Case and is skipped like an unknown element, at
                        ' every depth of this method.
                        Case "InNonPayment"
                            ' Sections are handled in document order, and repeated Licence,
                            ' SupportingDocumentReference, Invoice and Item elements are each
                            ' processed in turn.
                            For Each nod3 As Xml.XmlNode In nod2ChildNodes
                                nod3ChildNodes = nod3.ChildNodes
                                strErrorField = nod3.Name

                                ' Text nodes report the name #text and are skipped. Comments and
                                ' other node kinds pass this test but match no Case, so they are
                                ' ignored as well. The same guard appears at most depths; depths
                                ' without it rely on no Case matching #text.
                                If nod3.Name <> "#text" Then
                                    ' Each Case fills a different part of objInNonPayment: Header,
                                    ' Cargo, Transports, Parties, Licences, SupportingDocRefs,
                                    ' Invoices, Items or Summary. The sections share only two
                                    ' counters. intIndex is cleared by Header, Cargo and Item when
                                    ' each ends, and intRemarks is cleared by Header.
                                    Select Case nod3.Name
                                        ' A second Header element is read into the same Header
                                        ' object. Its single-valued fields overwrite the first
                                        ' Header's values. Fill-if-empty fields such as
                                        ' AdditionalRecipientID1 to 3 keep values already set and
                                        ' accept new ones only into empty slots.
                                        Case "Header"
                                            ' Header children are handled strictly in document
                                            ' order, and several rules below depend on that order.
                                            For Each nod4 As Xml.XmlNode In nod3ChildNodes
                                                nod4ChildNodes = nod4.ChildNodes
                                                strErrorField = nod4.Name

                                                'For Draft Save Only
                                                objInNonPayment.Header.DeclarantID = strRecipientID

                                                ' DeclarantID is assigned before each Header child
                                                ' is dispatched. By the time an IssuingAuthorityID
                                                ' element is read, DeclarantID already holds
                                                ' strRecipientID, whatever the element order.
                                                Select Case nod4.Name
                                                    ' Like every single-valued field in this method, a
                                                    ' repeated MessageReference overwrites the earlier
                                                    ' value, so the last occurrence in document order is
                                                    ' the one saved.
                                                    Case "MessageReference"
                                                        ' Every text value in this method is trimmed, so
                                                        ' leading and trailing spaces never reach the
                                                        ' object.
                                                        objInNonPayment.Header.MessageReference = nod4.InnerText.Trim()

                                                    ' The three parts of the unique reference are stored
                                                    ' as text. Unlike SubmissionDatetime, the Date child
                                                    ' is not parsed, so any content is accepted and no
                                                    ' format error can arise from it.
                                                    Case "UniqueReferenceNumber"
                                                        For Each nod5 As Xml.XmlNode In nod4ChildNodes
                                                            strErrorField = nod5.Name

                                                            Select Case nod5.Name
                                                                Case "ID"
                                                                    objInNonPayment.Header.UCRID = nod5.InnerText.Trim()
                                                                Case "Date"
                                                                    objInNonPayment.Header.UCRDate = nod5.InnerText.Trim()
                                                                Case "SequenceNumeric"
                                                                    ' UCRSequence keeps the text as given and is not
                                                                    ' parsed as a number.
                                                                    objInNonPayment.Header.UCRSequence = nod5.InnerText.Trim()
                                                            End Select
                                                        Next
                                                    Case "IssuingAuthorityID"
                                                        ' Len returns 0 for both Nothing and an empty
                                                        ' string. Because DeclarantID already holds
                                                        ' strRecipientID at this point, IssuingAuthorityID
                                                        ' is kept only when strRecipientID is empty or
                                                        ' Nothing.
                                                        If Len(objInNonPayment.Header.DeclarantID) <= 0 Then
                                                            objInNonPayment.Header.IssuingAuthorityID = nod4.InnerText.Trim()
                                                        End If

                                                    Case "CommonAccessReference"
                                                        ' The CommonAccessReference value goes into both
                                                        ' MessageType fields. Both are overwritten with
                                                        ' INPDEC once parsing finishes, so this value
                                                        ' survives only when an exception stops the method
                                                        ' first.
                                                        objInNonPayment.TradeNetMessage.MessageType = nod4.InnerText.Trim()
                                                        objInNonPayment.Header.MessageType = nod4.InnerText.Trim()

                                                    ' An empty DeclarationType element stores an empty
                                                    ' string, whose Len is 0. A later ApplicationType is
                                                    ' therefore still kept, exactly as when
                                                    ' DeclarationType is absent.
                                                    Case "DeclarationType"
                                                        objInNonPayment.Header.DeclarationType = nod4.InnerText.Trim()

                                                    Case "ApplicationType"
                                                        ' This rule depends on element order.
                                                        ' ApplicationType is stored only while no non-empty
                                                        ' DeclarationType has been read. If DeclarationType
                                                        ' comes first, ApplicationType is dropped; if
                                                        ' ApplicationType comes first, both are kept.
                                                        If Len(objInNonPayment.Header.DeclarationType) <= 0 Then
                                                            objInNonPayment.Header.ApplicationType = nod4.InnerText.Trim()
                                                        End If

                                                    Case "DeclarationIndicator"
                                                        ' Convert.ToBoolean accepts true or false in any
                                                        ' letter case, with surrounding spaces. The values
                                                        ' 1, 0, yes, or an empty element raise
                                                        ' FormatException, which aborts the whole save.
                                                        objInNonPayment.Header.DeclarationIndicator = Convert.ToBoolean(nod4.InnerText.Trim())

                                                    Case "PreviousPermitNumber"
                                                        objInNonPayment.Header.PreviousPermitNumber = nod4.InnerText.Trim()

                                                    Case "Remarks"
                                                        ' Only FreeText children create remarks. Text,
                                                        ' comments or other elements inside Remarks match no
                                                        ' Case, add nothing and do not advance the remark
                                                        ' number.
                                                        For Each nod5 As Xml.XmlNode In nod4ChildNodes
                                                            strErrorField = nod5.Name

                                                            Select Case nod5.Name
                                                                Case "FreeText"
                                                                    ' A new HeaderRemarks object for each FreeText child
                                                                    ' makes every remark a separate list entry, each
                                                                    ' carrying the job number, CR number and user ID of
                                                                    ' this save.
                                                                    Dim objRemarks As New TradEPermit.UC.HeaderRemarks
                                                                    objRemarks.JobNumber = strJobNumber
                                                                    objRemarks.CRNumber = strCRNumber
                                                                    objRemarks.UserID = strUserID
                                                                    ' Remark numbers are 1-based and count the FreeText
                                                                    ' children of one Remarks element. Three FreeText
                                                                    ' children are numbered 1, 2 and 3.
                                                                    objRemarks.SequenceNumber = intRemarks + 1
                                                                    objRemarks.Remarks = nod5.InnerText.Trim()

                                                                    ' Remarks are appended in document order, so within
                                                                    ' one Remarks element the list order matches the
                                                                    ' SequenceNumber order. Entries from a second
                                                                    ' Remarks element follow them, numbered from 1
                                                                    ' again.
                                                                    objInNonPayment.HeaderRemarks.Add(objRemarks)
                                                                    intRemarks = intRemarks + 1
                                                            End Select
                                                        Next

                                                        ' intRemarks is cleared after every Remarks element,
                                                        ' so a second Remarks element numbers its remarks
                                                        ' from 1 again. The clearing also matters because
                                                        ' the procedure-code branch reuses intRemarks as its
                                                        ' processing-code index and expects it to start at
                                                        ' zero.
                                                        intRemarks = 0

                                                    Case "AdditionalRecipientID"
                                                        ' Up to three AdditionalRecipientID elements fill
                                                        ' slots 1, 2 and 3 in document order. A fourth and
                                                        ' any later one are dropped without error. An empty
                                                        ' value leaves its slot empty, so the next value
                                                        ' lands in that same slot.
                                                        If Len(objInNonPayment.Header.AdditionalRecipientID1) <= 0 Then
                                                            objInNonPayment.Header.AdditionalRecipientID1 = nod4.InnerText.Trim()
                                                        Else
                                                            If Len(objInNonPayment.Header.AdditionalRecipientID2) <= 0 Then
                                                                objInNonPayment.Header.AdditionalRecipientID2 = nod4.InnerText.Trim()
                                                            Else
                                                                If Len(objInNonPayment.Header.AdditionalRecipientID3) <= 0 Then
                                                                    objInNonPayment.Header.AdditionalRecipientID3 = nod4.InnerText.Trim()
                                                                End If
                                                            End If
                                                        End If

                                                    Case "BankerGuaranteeCode"
                                                        objInNonPayment.Header.BankerGuaranteeCode = nod4.InnerText.Trim()

                                                    Case "CustomsProcedureCodeInformation"
                                                        ' One procedure-code entry is appended per
                                                        ' CustomsProcedureCodeInformation element and then
                                                        ' addressed as
                                                        ' HeaderCustomsProcedureCodes(intIndex). This works
                                                        ' only while intIndex matches the entry's list
                                                        ' position, which holds when the list was empty as
                                                        ' the Header began.
                                                        objInNonPayment.HeaderCustomsProcedureCodes.Add(New TradEPermit.UC.HeaderCustomsProcedureCode)
                                                        ' Element children here may come in any order.
                                                        ' CustomsProcedureCode and each CPCProcessingCode
                                                        ' write to the entry at intIndex, and the entry's
                                                        ' SequenceNumber is set before any child is
                                                        ' dispatched. A processing code that precedes the
                                                        ' procedure code therefore still copies the right
                                                        ' sequence.
                                                        For Each nod5 As Xml.XmlNode In nod4ChildNodes
                                                            strErrorField = nod5.Name

                                                            If nod5.Name <> "#text" Then
                                                                ' The key fields are rewritten for every element
                                                                ' child, which is harmless because the values do not
                                                                ' change. An entry whose element has no element
                                                                ' children stays in the list without them.
                                                                objInNonPayment.HeaderCustomsProcedureCodes(intIndex).JobNumber = strJobNumber
                                                                objInNonPayment.HeaderCustomsProcedureCodes(intIndex).CRNumber = strCRNumber
                                                                objInNonPayment.HeaderCustomsProcedureCodes(intIndex).UserID = strUserID
                                                                ' Procedure-code sequence numbers are 1-based, so
                                                                ' the third CustomsProcedureCodeInformation element
                                                                ' gets 3.
                                                                objInNonPayment.HeaderCustomsProcedureCodes(intIndex).SequenceNumber = intIndex + 1

                                                                Select Case nod5.Name
                                                                    ' A repeated CustomsProcedureCode inside the same
                                                                    ' element overwrites the earlier one. Only a new
                                                                    ' CustomsProcedureCodeInformation element starts a
                                                                    ' new entry.
                                                                    Case "CustomsProcedureCode"
                                                                        objInNonPayment.HeaderCustomsProcedureCodes(intIndex).CustomsProcedureCode = nod5.InnerText.Trim()
                                                                    Case "CPCProcessingCode"
                                                                        ' The processing code is appended empty and then
                                                                        ' filled through
                                                                        ' HeaderCustomsProcessingCodes(intRemarks), so
                                                                        ' intRemarks must equal its list position. That
                                                                        ' match relies on the counter starting at 0 for each
                                                                        ' procedure code and advancing once per Add.
                                                                        objInNonPayment.HeaderCustomsProcedureCodes(intIndex).HeaderCustomsProcessingCodes.Add(New TradEPermit.UC.HeaderCustomsProcessingCode)
                                                                        ' Here intRemarks is the processing-code index
                                                                        ' within the current procedure code. Each processing
                                                                        ' code copies its parent's SequenceNumber and
                                                                        ' receives its own 1-based AdditionalSequenceNumber.
                                                                        ' Example: the second processing code under the
                                                                        ' third procedure code carries 3 and 2.
                                                                        objInNonPayment.HeaderCustomsProcedureCodes(intIndex).HeaderCustomsProcessingCodes(intRemarks).JobNumber = strJobNumber
                                                                        objInNonPayment.HeaderCustomsProcedureCodes(intIndex).HeaderCustomsProcessingCodes(intRemarks).CRNumber = strCRNumber
                                                                        objInNonPayment.HeaderCustomsProcedureCodes(intIndex).HeaderCustomsProcessingCodes(intRemarks).UserID = strUserID
                                                                        objInNonPayment.HeaderCustomsProcedureCodes(intIndex).HeaderCustomsProcessingCodes(intRemarks).SequenceNumber = objInNonPayment.HeaderCustomsProcedureCodes(intIndex).SequenceNumber
                                                                        objInNonPayment.HeaderCustomsProcedureCodes(intIndex).HeaderCustomsProcessingCodes(intRemarks).AdditionalSequenceNumber = intRemarks + 1

                                                                        For Each nod6 As Xml.XmlNode In nod5.ChildNodes
                                                                            strErrorField = nod6.Name

                                                                            If nod6.Name <> "#text" Then
                                                                                Select Case nod6.Name
                                                                                    ' Each of the three processing codes overwrites on
                                                                                    ' repeat within one CPCProcessingCode. A code that
                                                                                    ' is absent stays unset on that entry.
                                                                                    Case "ProcessingCodeOne"
                                                                                        objInNonPayment.HeaderCustomsProcedureCodes(intIndex).HeaderCustomsProcessingCodes(intRemarks).ProcessingCodeOne = nod6.InnerText.Trim()

                                                                                    Case "ProcessingCodeTwo"
                                                                                        objInNonPayment.HeaderCustomsProcedureCodes(intIndex).HeaderCustomsProcessingCodes(intRemarks).ProcessingCodeTwo = nod6.InnerText.Trim()

                                                                                    Case "ProcessingCodeThree"
                                                                                        objInNonPayment.HeaderCustomsProcedureCodes(intIndex).HeaderCustomsProcessingCodes(intRemarks).ProcessingCodeThree = nod6.InnerText.Trim()
                                                                                End Select
                                                                            End If
                                                                        Next

                                                                        ' The index advances only after the processing code
                                                                        ' is filled, so the Add and the indexed writes above
                                                                        ' refer to the same entry.
                                                                        intRemarks = intRemarks + 1
                                                                End Select
                                                            End If
                                                        Next

                                                        ' Both counters move on together: the next procedure
                                                        ' code takes the next slot, and its processing codes
                                                        ' start again at index 0.
                                                        intIndex = intIndex + 1
                                                        intRemarks = 0

                                                    Case "SubmissionDatetime"
                                                        ' The value must begin with 14 digits: year, month,
                                                        ' day, hour, minute and second. These are read as 4,
                                                        ' 2, 2, 2, 2 and 2 characters from offsets 0, 4, 6,
                                                        ' 8, 10 and 12, and anything after the 14th
                                                        ' character is ignored. A shorter value makes
                                                        ' Substring raise ArgumentOutOfRangeException.
                                                        ' Non-digits raise FormatException, and an
                                                        ' out-of-range month or hour makes the DateTime
                                                        ' constructor raise. The result is marked as local
                                                        ' time.
                                                        objInNonPayment.Header.SubmissionDatetime = New DateTime(Convert.ToInt32(nod4.InnerText.Trim.Substring(0, 4)), Convert.ToInt32(nod4.InnerText.Trim.Substring(4, 2)), Convert.ToInt32(nod4.InnerText.Trim.Substring(6, 2)), _
                                                                            Convert.ToInt32(nod4.InnerText.Trim.Substring(8, 2)), Convert.ToInt32(nod4.InnerText.Trim.Substring(10, 2)), Convert.ToInt32(nod4.InnerText.Trim.Substring(12, 2)), DateTimeKind.Local)

                                                End Select
                                            Next

                                            ' Resetting here starts Cargo's transport-equipment
                                            ' numbering at the first slot. It also keeps a
                                            ' leftover processing-code index out of later
                                            ' sections.
                                            intRemarks = 0
                                            intIndex = 0

                                        ' Cargo fills one Cargo object. Single values such as
                                        ' CargoPackingType and the location codes are overwritten
                                        ' by repeated elements. Each TransportEquipment appends an
                                        ' entry to CargoTransportEquipments, so only the equipment
                                        ' grows with repetition.
                                        Case "Cargo"
                                            For Each nod4 As Xml.XmlNode In nod3ChildNodes
                                                nod4ChildNodes = nod4.ChildNodes
                                                strErrorField = nod4.Name

                                                If nod4.Name <> "#text" Then
                                                    Select Case nod4.Name
                                                        Case "CargoPackingType"
                                                            objInNonPayment.Cargo.CargoPackingType = nod4.InnerText.Trim()

                                                        Case "ReleaseLocation"
                                                            ' This loop has no #text guard. Text children match
                                                            ' no Case and are skipped anyway.
                                                            For Each nod5 As Xml.XmlNode In nod4ChildNodes
                                                                strErrorField = nod5.Name

                                                                Select Case nod5.Name
                                                                    ' The location code and name are kept as given. The
                                                                    ' name goes into the NameAddress field without being
                                                                    ' split or cut.
                                                                    Case "LocationCode"
                                                                        objInNonPayment.Cargo.ReleaseLocationCode = nod5.InnerText.Trim()
                                                                    Case "LocationName"
                                                                        objInNonPayment.Cargo.ReleaseLocationNameAddress = nod5.InnerText.Trim()
                                                                End Select
                                                            Next

                                                        Case "ReceiptLocation"
                                                            For Each nod5 As Xml.XmlNode In nod4ChildNodes
                                                                strErrorField = nod5.Name

                                                                If nod5.Name <> "#text" Then
                                                                    Select Case nod5.Name
                                                                        Case "LocationCode"
                                                                            objInNonPayment.Cargo.ReceiptLocationCode = nod5.InnerText.Trim()
                                                                        Case "LocationName"
                                                                            objInNonPayment.Cargo.ReceiptLocationNameAddress = nod5.InnerText.Trim()
                                                                    End Select
                                                                End If
                                                            Next

                                                        ' Only LocationCode is read for the storage
                                                        ' location. A LocationName child, which the release
                                                        ' and receipt locations accept, is ignored here.
                                                        Case "StorageLocation"
                                                            For Each nod5 As Xml.XmlNode In nod4ChildNodes
                                                                nod5ChildNodes = nod5.ChildNodes
                                                                strErrorField = nod5.Name

                                                                If nod5.Name <> "#text" Then
                                                                    Select Case nod5.Name
                                                                        Case "LocationCode"
                                                                            objInNonPayment.Cargo.StorageLocationCode = nod5.InnerText.Trim()
                                                                    End Select
                                                                End If
                                                            Next

                                                        Case "TransportEquipment"
                                                            ' At most 99 TransportEquipment elements are kept,
                                                            ' at indexes 0 to 98. Later ones are skipped whole,
                                                            ' and the counter stays at 99 so none of them reach
                                                            ' the list.
                                                            If intIndex < 99 Then
                                                                ' The entry is appended before its children are
                                                                ' read. If a child value then fails to parse, the
                                                                ' exception ends the method with this entry already
                                                                ' in the list and only partly filled.
                                                                objInNonPayment.CargoTransportEquipments.Add(New TradEPermit.UC.CargoTransportEquipment)
                                                                objInNonPayment.CargoTransportEquipments(intIndex).JobNumber = strJobNumber
                                                                objInNonPayment.CargoTransportEquipments(intIndex).CRNumber = strCRNumber
                                                                objInNonPayment.CargoTransportEquipments(intIndex).UserID = strUserID
                                                                ' The default sequence is the element's 1-based
                                                                ' position. A SequenceNumeric child replaces the
                                                                ' stored number but not the list position used for
                                                                ' indexing.
                                                                objInNonPayment.CargoTransportEquipments(intIndex).SequenceNumber = intIndex + 1

                                                                For Each nod5 As Xml.XmlNode In nod4ChildNodes
                                                                    nod5ChildNodes = nod5.ChildNodes
                                                                    strErrorField = nod5.Name

                                                                    If nod5.Name <> "#text" Then
                                                                        Select Case nod5.Name
                                                                            Case "SequenceNumeric"
                                                                                ' Convert.ToInt32 needs a whole number: 3 parses,
                                                                                ' while 3.0 or an empty element raises
                                                                                ' FormatException and aborts the parse.
                                                                                objInNonPayment.CargoTransportEquipments(intIndex).SequenceNumber = Convert.ToInt32(nod5.InnerText.Trim())

                                                                            Case "EquipmentID"
                                                                                objInNonPayment.CargoTransportEquipments(intIndex).EquipmentID = nod5.InnerText.Trim()

                                                                            Case "SizeTypeCode"
                                                                                objInNonPayment.CargoTransportEquipments(intIndex).SizeTypeCode = String.Empty
                                                                                objInNonPayment.CargoTransportEquipments(intIndex).SizeCode = String.Empty
                                                                                objInNonPayment.CargoTransportEquipments(intIndex).TypeCode = String.Empty

                                                                                ' Mid is 1-based and never throws on short input.
                                                                                ' For 12345678, TypeCode gets 123 and SizeCode gets
                                                                                ' 45678. A two-character value becomes TypeCode
                                                                                ' whole and leaves SizeCode empty. SizeTypeCode
                                                                                ' always keeps the full trimmed value.
                                                                                objInNonPayment.CargoTransportEquipments(intIndex).TypeCode = Mid(nod5.InnerText.Trim(), 1, 3)
                                                                                ' Example: for ABCD, TypeCode gets ABC and SizeCode
                                                                                ' gets D, because Mid from position 4 returns
                                                                                ' whatever remains when fewer than 5 characters are
                                                                                ' left.
                                                                                objInNonPayment.CargoTransportEquipments(intIndex).SizeCode = Mid(nod5.InnerText.Trim(), 4, 5)
                                                                                objInNonPayment.CargoTransportEquipments(intIndex).SizeTypeCode = nod5.InnerText.Trim()

                                                                            Case "EquipmentWeightMeasureNumeric"
                                                                                ' The weight is parsed as Int32, so 1500 is accepted
                                                                                ' but 1500.5 or an empty element raises
                                                                                ' FormatException.
                                                                                objInNonPayment.CargoTransportEquipments(intIndex).EquipmentWeightMeasureNumeric = Convert.ToInt32(nod5.InnerText.Trim())

                                                                            ' The seal ID is a single value on the equipment.
                                                                            ' Each SealID overwrites the previous one, so with
                                                                            ' several TransportEquipmentSeal elements or several
                                                                            ' SealID children only the last SealID in document
                                                                            ' order is kept.
                                                                            Case "TransportEquipmentSeal"
                                                                                For Each nod6 As Xml.XmlNode In nod5ChildNodes
                                                                                    nod6ChildNodes = nod6.ChildNodes
                                                                                    strErrorField = nod6.Name

                                                                                    If nod6.Name <> "#text" Then
                                                                                        Select Case nod6.Name
                                                                                            Case "SealID"
                                                                                                objInNonPayment.CargoTransportEquipments(intIndex).TransportEquipmentSealID = nod6.InnerText.Trim()
                                                                                        End Select
                                                                                    End If
                                                                                Next
                                                                        End Select
                                                                    End If
                                                                Next

                                                                ' The counter advances only for kept equipment. It
                                                                ' therefore stays equal to the list position used by
                                                                ' the next Add, and to that entry's default
                                                                ' SequenceNumber minus one.
                                                                intIndex = intIndex + 1
                                                            End If

                                                        Case "SupplyIndicator"
                                                            ' The same Convert.ToBoolean rules apply as for
                                                            ' DeclarationIndicator.
                                                            objInNonPayment.Cargo.SupplyIndicator = Convert.ToBoolean(nod4.InnerText.Trim())

                                                        ' Only StartDate and EndDate are read from the
                                                        ' period, and each is parsed on its own. A period
                                                        ' with only an EndDate leaves the start property
                                                        ' untouched, and no check compares the two dates.
                                                        Case "ExhibitionTemporaryImportPeriod"
                                                            For Each nod5 As Xml.XmlNode In nod4.ChildNodes
                                                                nod6ChildNodes = nod5.ChildNodes
                                                                strErrorField = nod5.Name

                                                                If nod5.Name <> "#text" Then
                                                                    Select Case nod5.Name
                                                                        Case "StartDate"
                                                                            ' The date is read as yyyyMMdd from the first 8
                                                                            ' characters, and the time part is midnight. Extra
                                                                            ' characters are ignored; fewer than 8 raise
                                                                            ' ArgumentOutOfRangeException.
                                                                            objInNonPayment.Cargo.ExhibitionTemporaryImportPeriodStart = New DateTime(Convert.ToInt32(nod5.InnerText.Trim.Substring(0, 4)), Convert.ToInt32(nod5.InnerText.Trim.Substring(4, 2)), Convert.ToInt32(nod5.InnerText.Trim.Substring(6, 2)))

                                                                        Case "EndDate"
                                                                            ' The end date is stored in
                                                                            ' ExhibitionTemporaryImportPeriod, and the start
                                                                            ' date in ExhibitionTemporaryImportPeriodStart.
                                                                            objInNonPayment.Cargo.ExhibitionTemporaryImportPeriod = New DateTime(Convert.ToInt32(nod5.InnerText.Trim.Substring(0, 4)), Convert.ToInt32(nod5.InnerText.Trim.Substring(4, 2)), Convert.ToInt32(nod5.InnerText.Trim.Substring(6, 2)))
                                                                    End Select
                                                                End If
                                                            Next

                                                        Case "BlanketStartDate"
                                                            ' BlanketStartDate writes the same property as
                                                            ' StartDate, so whichever of the two appears later
                                                            ' inside Cargo wins.
                                                            objInNonPayment.Cargo.ExhibitionTemporaryImportPeriodStart = New DateTime(Convert.ToInt32(nod4.InnerText.Trim.Substring(0, 4)), Convert.ToInt32(nod4.InnerText.Trim.Substring(4, 2)), Convert.ToInt32(nod4.InnerText.Trim.Substring(6, 2)))
                                                    End Select
                                                End If
                                            Next

                                            ' Cleared here so the first item's CASC products start
                                            ' at index 0.
                                            intIndex = 0

                                        Case "Transport"
                                            ' Each InwardTransport child gets its own Transport object,
                                            ' with direction IN and sequence 1.
                                            Dim objTransport As New TradEPermit.UC.Transport

                                            For Each nod4 As Xml.XmlNode In nod3ChildNodes
                                                nod4ChildNodes = nod4.ChildNodes
                                                strErrorField = nod4.Name

                                                If nod4.Name <> "#text" Then
                                                    Select Case nod4.Name
                                                        ' Every InwardTransport element creates and appends
                                                        ' its own entry with sequence 1. Two InwardTransport
                                                        ' elements therefore produce two IN entries that
                                                        ' both carry sequence 1.
                                                        Case "InwardTransport"
                                                            objTransport = New TradEPermit.UC.Transport
                                                            objTransport.JobNumber = strJobNumber
                                                            objTransport.CRNumber = strCRNumber
                                                            objTransport.UserID = strUserID
                                                            ' Direction is a two-character code: IN for the inward
                                                            ' leg and OU for the outward leg.
                                                            objTransport.Direction = "IN"
                                                            objTransport.SequenceNumber = 1
                                                            For Each nod5 As Xml.XmlNode In nod4ChildNodes
                                                                nod5ChildNodes = nod5.ChildNodes
                                                                strErrorField = nod5.Name

                                                                If nod5.Name <> "#text" Then
                                                                    Select Case nod5.Name
                                                                        Case "TransportMeans"
                                                                            ' There is no #text guard at this depth. A text
                                                                            ' child matches neither Case and is skipped.
                                                                            For Each nod6 As Xml.XmlNode In nod5ChildNodes
                                                                                nod6ChildNodes = nod6.ChildNodes
                                                                                strErrorField = nod6.Name

                                                                                Select Case nod6.Name
                                                                                    ' The inward leg maps ModeCode to TransportModeCode,
                                                                                    ' ConveyanceReferenceNumber to TransportID and
                                                                                    ' TransportIdentifier to VesselName. The outward
                                                                                    ' branch below uses the same mapping.
                                                                                    Case "TransportMode"
                                                                                        For Each nod7 As Xml.XmlNode In nod6ChildNodes
                                                                                            nod7ChildNodes = nod7.ChildNodes
                                                                                            strErrorField = nod7.Name

                                                                                            If nod7.Name <> "#text" Then
                                                                                                Select Case nod7.Name
                                                                                                    Case "ModeCode"
                                                                                                        objTransport.TransportModeCode = nod7.InnerText.Trim()

                                                                                                    Case "ConveyanceReferenceNumber"
                                                                                                        objTransport.TransportID = nod7.InnerText.Trim()

                                                                                                    Case "TransportIdentifier"
                                                                                                        objTransport.VesselName = nod7.InnerText.Trim()
                                                                                                End Select
                                                                                            End If
                                                                                        Next

                                                                                    ' MAWBOUCROBLNumber sits directly under
                                                                                    ' TransportMeans, beside TransportMode rather than
                                                                                    ' inside it.
                                                                                    Case "MAWBOUCROBLNumber"
                                                                                        objTransport.MAWBOUCROBLNumber = nod6.InnerText.Trim()
                                                                                End Select
                                                                            Next

                                                                        ' Text after the eighth character, such as a time
                                                                        ' part, is ignored by the Substring reads below. A
                                                                        ' month of 13 or a day of 32 makes the DateTime
                                                                        ' constructor raise ArgumentOutOfRangeException.
                                                                        Case "ArrivalDate"
                                                                            ' The date is read as yyyyMMdd from the first 8
                                                                            ' characters; fewer raise
                                                                            ' ArgumentOutOfRangeException.
                                                                            objTransport.ArrivalDate = New DateTime(Convert.ToInt32(nod5.InnerText.Trim.Substring(0, 4)), Convert.ToInt32(nod5.InnerText.Trim.Substring(4, 2)), Convert.ToInt32(nod5.InnerText.Trim.Substring(6, 2)))

                                                                        Case "LoadingPort"
                                                                            objTransport.LoadingPort = nod5.InnerText.Trim()

                                                                    End Select
                                                                End If
                                                            Next

                                                            ' The transport is added only after all its children
                                                            ' are read, so the stored object already holds every
                                                            ' inward value.
                                                            objInNonPayment.Transports.Add(objTransport)

                                                        Case "OutwardTransport"
                                                            ' The outward leg gets its own object. An inward leg
                                                            ' already in the list keeps its values, because
                                                            ' objTransport now refers to a different object.
                                                            objTransport = New TradEPermit.UC.Transport
                                                            objTransport.JobNumber = strJobNumber
                                                            objTransport.CRNumber = strCRNumber
                                                            objTransport.UserID = strUserID
                                                            objTransport.Direction = "OU"
                                                            ' Sequence 2 is given only when exactly one
                                                            ' transport is already in the list. That is the case
                                                            ' when InwardTransport came before OutwardTransport
                                                            ' in this element and the list started empty. If
                                                            ' OutwardTransport comes first, it takes sequence 1.
                                                            If objInNonPayment.Transports.Count = 1 Then
                                                                ' Example: after one InwardTransport, Count is 1 and
                                                                ' this leg is numbered 2. After two InwardTransport
                                                                ' elements, Count is 2, the test fails, and this leg
                                                                ' is numbered 1, the same as both inward legs.
                                                                objTransport.SequenceNumber = 2
                                                            Else
                                                                objTransport.SequenceNumber = 1
                                                            End If

                                                            For Each nod5 As Xml.XmlNode In nod4ChildNodes
                                                                nod5ChildNodes = nod5.ChildNodes
                                                                strErrorField = nod5.Name

                                                                If nod5.Name <> "#text" Then
                                                                    Select Case nod5.Name
                                                                        Case "TransportMeans"
                                                                            For Each nod6 As Xml.XmlNode In nod5ChildNodes
                                                                                nod6ChildNodes = nod6.ChildNodes
                                                                                strErrorField = nod6.Name

                                                                                Select Case nod6.Name
                                                                                    Case "TransportMode"
                                                                                        For Each nod7 As Xml.XmlNode In nod6ChildNodes
                                                                                            nod7ChildNodes = nod7.ChildNodes
                                                                                            strErrorField = nod7.Name

                                                                                            If nod7.Name <> "#text" Then
                                                                                                Select Case nod7.Name
                                                                                                    Case "ModeCode"
                                                                                                        objTransport.TransportModeCode = nod7.InnerText.Trim()

                                                                                                    Case "ConveyanceReferenceNumber"
                                                                                                        objTransport.TransportID = nod7.InnerText.Trim()

                                                                                                    Case "TransportIdentifier"
                                                                                                        objTransport.VesselName = nod7.InnerText.Trim()
                                                                                                End Select
                                                                                            End If
                                                                                        Next

                                                                                    Case "MAWBOUCROBLNumber"
                                                                                        objTransport.MAWBOUCROBLNumber = nod6.InnerText.Trim()

                                                                                    ' Only the outward leg reads VesselLocation. The
                                                                                    ' inward branch has no such Case, so a
                                                                                    ' VesselLocation under InwardTransport is ignored.
                                                                                    Case "VesselLocation"
                                                                                        For Each nod7 As Xml.XmlNode In nod6ChildNodes
                                                                                            nod7ChildNodes = nod7.ChildNodes
                                                                                            strErrorField = nod7.Name

                                                                                            If nod7.Name <> "#text" Then
                                                                                                Select Case nod7.Name
                                                                                                    Case "LocationCode"
                                                                                                        objTransport.VesselLocationCode = nod7.InnerText.Trim()

                                                                                                    Case "LocationName"
                                                                                                        objTransport.VesselLocationName = nod7.InnerText.Trim()
                                                                                                End Select
                                                                                            End If
                                                                                        Next
                                                                                End Select
                                                                            Next

                                                                        ' AdditionalVesselInformation is read only for the
                                                                        ' outward leg. Each of its values is a single field
                                                                        ' on the outward Transport and is overwritten if
                                                                        ' repeated.
                                                                        Case "AdditionalVesselInformation"
                                                                            For Each nod6 As Xml.XmlNode In nod5ChildNodes
                                                                                nod6ChildNodes = nod6.ChildNodes
                                                                                strErrorField = nod6.Name

                                                                                Select Case nod6.Name
                                                                                    Case "VesselType"
                                                                                        objTransport.VesselType = nod6.InnerText.Trim()

                                                                                    Case "NetRegisterTonnage"
                                                                                        objTransport.NetRegisterTonnage = Convert.ToDouble(nod6.InnerText.Trim())

                                                                                    Case "VesselNationality"
                                                                                        objTransport.VesselNationality = nod6.InnerText.Trim()

                                                                                    Case "TowingVessel"
                                                                                        For Each nod7 As Xml.XmlNode In nod6ChildNodes
                                                                                            strErrorField = nod7.Name

                                                                                            Select Case nod7.Name
                                                                                                Case "ModeCode"
                                                                                                    ' The towing vessel's ModeCode writes the same
                                                                                                    ' TransportModeCode as TransportMeans, so whichever
                                                                                                    ' appears later inside OutwardTransport wins.
                                                                                                    objTransport.TransportModeCode = nod7.InnerText.Trim()

                                                                                                Case "VesselID"
                                                                                                    objTransport.TowingVesselID = nod7.InnerText.Trim()

                                                                                                Case "VesselName"
                                                                                                    objTransport.TowingVesselName = nod7.InnerText.Trim()
                                                                                            End Select
                                                                                        Next

                                                                                    ' LoadingNextPort and LoadingFinalPort are taken
                                                                                    ' from inside AdditionalVesselInformation.
                                                                                    ' DischargePort and FinalDestinationCountry sit
                                                                                    ' directly under OutwardTransport.
                                                                                    Case "LoadingNextPort"
                                                                                        objTransport.LoadingNextPort = nod6.InnerText.Trim()

                                                                                    Case "LoadingFinalPort"
                                                                                        objTransport.LoadingFinalPort = nod6.InnerText.Trim()
                                                                                End Select
                                                                            Next

                                                                        Case "DepartureDate"
                                                                            ' The date is read as yyyyMMdd from the first 8
                                                                            ' characters, using the same length rules as
                                                                            ' ArrivalDate.
                                                                            objTransport.DepartureDate = New DateTime(Convert.ToInt32(nod5.InnerText.Trim.Substring(0, 4)), Convert.ToInt32(nod5.InnerText.Trim.Substring(4, 2)), Convert.ToInt32(nod5.InnerText.Trim.Substring(6, 2)))

                                                                        Case "DischargePort"
                                                                            objTransport.DischargePort = nod5.InnerText.Trim()

                                                                        Case "FinalDestinationCountry"
                                                                            objTransport.FinalDestinationCountry = nod5.InnerText.Trim()
                                                                    End Select
                                                                End If
                                                            Next

                                                            ' An OutwardTransport with no recognised children
                                                            ' still adds a transport that carries only the key
                                                            ' fields and direction OU.
                                                            objInNonPayment.Transports.Add(objTransport)
                                                    End Select
                                                End If
                                            Next

                                        ' Every recognised party element appends one Party, even
                                        ' when none of its children are recognised. The element
                                        ' names map to these Type codes: DeclarantParty DT,
                                        ' DeclaringAgentParty AE, FreightForwarderParty FW,
                                        ' InwardCarrierAgentParty CG, ImporterParty IM,
                                        ' OutwardCarrierAgentParty CA, ExporterParty EX,
                                        ' ConsigneeParty CN and ClaimantParty CC. Any other party
                                        ' element name adds nothing.
                                        Case "Party"
                                            For Each nod4 As Xml.XmlNode In nod3ChildNodes
                                                nod4ChildNodes = nod4.ChildNodes
                                                strErrorField = nod4.Name

                                                If nod4.Name <> "#text" Then
                                                    Select Case nod4.Name
                                                        Case "DeclarantParty"
                                                            ' Each party element appends a new Party, and every
                                                            ' nested value below is written to the last list
                                                            ' entry, so values always land on the party just
                                                            ' added. The constructor receives job number, CR
                                                            ' number, user ID and the two-letter type joined
                                                            ' with no separator. Example: J1, C2 and U3 give
                                                            ' J1C2U3DT.
                                                            objInNonPayment.Parties.Add(New TradEPermit.UC.Party(strJobNumber & strCRNumber & strUserID & "DT"))
                                                            ' The key fields and Type are also assigned after
                                                            ' construction, so the stored Party carries them as
                                                            ' separate values alongside the combined key passed
                                                            ' to the constructor.
                                                            objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).JobNumber = strJobNumber
                                                            objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).CRNumber = strCRNumber
                                                            objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).UserID = strUserID
                                                            objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).Type = "DT"

                                                            For Each nod5 As Xml.XmlNode In nod4ChildNodes
                                                                nod5ChildNodes = nod5.ChildNodes
                                                                strErrorField = nod5.Name

                                                                If nod5.Name <> "#text" Then
                                                                    Select Case nod5.Name
                                                                        Case "PersonInformation"
                                                                            For Each nod6 As Xml.XmlNode In nod5ChildNodes
                                                                                nod6ChildNodes = nod6.ChildNodes
                                                                                strErrorField = nod6.Name

                                                                                If nod6.Name <> "#text" Then
                                                                                    Select Case nod6.Name
                                                                                        ' A repeated CodeValue overwrites the earlier one.
                                                                                        ' The declarant's CodeValue fills ICNumber, the same
                                                                                        ' field that the claimant's ClaimantInformation
                                                                                        ' fills.
                                                                                        Case "CodeValue"
                                                                                            objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).ICNumber = nod6.InnerText.Trim()

                                                                                        Case "Name"
                                                                                            ' Name1 takes the first non-empty Name. Later Name
                                                                                            ' elements are ignored, and an empty one does not
                                                                                            ' block a later value.
                                                                                            If Len(objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).Name1) <= 0 AndAlso Len(nod6.InnerText.Trim()) > 0 Then
                                                                                                objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).Name1 = nod6.InnerText.Trim()
                                                                                            End If
                                                                                    End Select
                                                                                End If
                                                                            Next

                                                                        ' The telephone number is read directly under
                                                                        ' DeclarantParty, not under PersonInformation, and
                                                                        ' is stored as text without a format check.
                                                                        Case "Telephone"
                                                                            objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).TelephoneNumber = nod5.InnerText.Trim()
                                                                    End Select
                                                                End If
                                                            Next

                                                        ' The declaring agent reads one identification and
                                                        ' up to two names. The freight forwarder and both
                                                        ' carrier agents share this layout with other Type
                                                        ' codes. The importer shares it too, apart from its
                                                        ' shorter name slots.
                                                        Case "DeclaringAgentParty"
                                                            objInNonPayment.Parties.Add(New TradEPermit.UC.Party(strJobNumber & strCRNumber & strUserID & "AE"))
                                                            objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).JobNumber = strJobNumber
                                                            objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).CRNumber = strCRNumber
                                                            objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).UserID = strUserID
                                                            objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).Type = "AE"

                                                            For Each nod5 As Xml.XmlNode In nod4ChildNodes
                                                                nod5ChildNodes = nod5.ChildNodes
                                                                strErrorField = nod5.Name

                                                                If nod5.Name <> "#text" Then
                                                                    Select Case nod5.Name
                                                                        ' Every ID child writes PartyCRNumber, so with
                                                                        ' several ID children the last one wins.
                                                                        Case "PartyIdentification"
                                                                            For Each nod6 As Xml.XmlNode In nod5ChildNodes
                                                                                nod6ChildNodes = nod6.ChildNodes
                                                                                strErrorField = nod6.Name

                                                                                If nod6.Name <> "#text" Then
                                                                                    Select Case nod6.Name
                                                                                        Case "ID"
                                                                                            objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyCRNumber = nod6.InnerText.Trim()
                                                                                    End Select
                                                                                End If
                                                                            Next

                                                                        Case "PartyName"
                                                                            For Each nod6 As Xml.XmlNode In nod5ChildNodes
                                                                                nod6ChildNodes = nod6.ChildNodes
                                                                                strErrorField = nod6.Name

                                                                                If nod6.Name <> "#text" Then
                                                                                    Select Case nod6.Name
                                                                                        Case "Name"
                                                                                            ' Agent names use two 50-character slots. The first
                                                                                            ' Name fills PartyName1, cut to its first 50
                                                                                            ' characters. A second Name of 50 characters or
                                                                                            ' fewer fills PartyName2 whole; a longer one
                                                                                            ' contributes only its characters 51 to 100.
                                                                                            ' Example: a 60-character second name leaves its
                                                                                            ' last 10 characters. A third and any later Name is
                                                                                            ' dropped.
                                                                                            If Len(objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyName1) <= 0 Then
                                                                                                If Len(nod6.InnerText.Trim()) > 50 Then
                                                                                                    objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyName1 = Mid(nod6.InnerText.Trim(), 1, 50)
                                                                                                Else
                                                                                                    objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyName1 = nod6.InnerText.Trim()
                                                                                                End If
                                                                                            Else
                                                                                                If Len(objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyName2) <= 0 Then
                                                                                                    If Len(nod6.InnerText.Trim()) > 50 Then
                                                                                                        ' Example: a 120-character second name keeps
                                                                                                        ' characters 51 to 100 and drops 101 to 120. A
                                                                                                        ' 45-character second name is kept whole by the Else
                                                                                                        ' branch.
                                                                                                        objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyName2 = Mid(nod6.InnerText.Trim(), 51, 50)
                                                                                                    Else
                                                                                                        objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyName2 = nod6.InnerText.Trim()
                                                                                                    End If
                                                                                                End If
                                                                                            End If
                                                                                    End Select
                                                                                End If
                                                                            Next
                                                                    End Select
                                                                End If
                                                            Next

                                                        ' The freight forwarder is read exactly like the
                                                        ' declaring agent, with Type FW.
                                                        Case "FreightForwarderParty"
                                                            objInNonPayment.Parties.Add(New TradEPermit.UC.Party(strJobNumber & strCRNumber & strUserID & "FW"))
                                                            objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).JobNumber = strJobNumber
                                                            objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).CRNumber = strCRNumber
                                                            objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).UserID = strUserID
                                                            objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).Type = "FW"

                                                            For Each nod5 As Xml.XmlNode In nod4ChildNodes
                                                                nod5ChildNodes = nod5.ChildNodes
                                                                strErrorField = nod5.Name

                                                                If nod5.Name <> "#text" Then
                                                                    Select Case nod5.Name
                                                                        Case "PartyIdentification"
                                                                            For Each nod6 As Xml.XmlNode In nod5ChildNodes
                                                                                nod6ChildNodes = nod6.ChildNodes
                                                                                strErrorField = nod6.Name

                                                                                If nod6.Name <> "#text" Then
                                                                                    Select Case nod6.Name
                                                                                        Case "ID"
                                                                                            objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyCRNumber = nod6.InnerText.Trim()
                                                                                    End Select
                                                                                End If
                                                                            Next

                                                                        Case "PartyName"
                                                                            For Each nod6 As Xml.XmlNode In nod5ChildNodes
                                                                                nod6ChildNodes = nod6.ChildNodes
                                                                                strErrorField = nod6.Name

                                                                                If nod6.Name <> "#text" Then
                                                                                    Select Case nod6.Name
                                                                                        Case "Name"
                                                                                            ' The same two-slot, 50-character name rule applies
                                                                                            ' as for the declaring agent.
                                                                                            If Len(objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyName1) <= 0 Then
                                                                                                If Len(nod6.InnerText.Trim()) > 50 Then
                                                                                                    objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyName1 = Mid(nod6.InnerText.Trim(), 1, 50)
                                                                                                Else
                                                                                                    objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyName1 = nod6.InnerText.Trim()
                                                                                                End If
                                                                                            Else
                                                                                                If Len(objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyName2) <= 0 Then
                                                                                                    If Len(nod6.InnerText.Trim()) > 50 Then
                                                                                                        objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyName2 = Mid(nod6.InnerText.Trim(), 51, 50)
                                                                                                    Else
                                                                                                        objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyName2 = nod6.InnerText.Trim()
                                                                                                    End If
                                                                                                End If
                                                                                            End If
                                                                                    End Select
                                                                                End If
                                                                            Next
                                                                    End Select
                                                                End If
                                                            Next

                                                        ' The inward carrier agent is read exactly like the
                                                        ' declaring agent, with Type CG.
                                                        Case "InwardCarrierAgentParty"
                                                            objInNonPayment.Parties.Add(New TradEPermit.UC.Party(strJobNumber & strCRNumber & strUserID & "CG"))
                                                            objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).JobNumber = strJobNumber
                                                            objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).CRNumber = strCRNumber
                                                            objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).UserID = strUserID
                                                            objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).Type = "CG"

                                                            For Each nod5 As Xml.XmlNode In nod4ChildNodes
                                                                nod5ChildNodes = nod5.ChildNodes
                                                                strErrorField = nod5.Name

                                                                If nod5.Name <> "#text" Then
                                                                    Select Case nod5.Name
                                                                        Case "PartyIdentification"
                                                                            For Each nod6 As Xml.XmlNode In nod5ChildNodes
                                                                                nod6ChildNodes = nod6.ChildNodes
                                                                                strErrorField = nod6.Name

                                                                                If nod6.Name <> "#text" Then
                                                                                    Select Case nod6.Name
                                                                                        Case "ID"
                                                                                            objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyCRNumber = nod6.InnerText.Trim()
                                                                                    End Select
                                                                                End If
                                                                            Next

                                                                        Case "PartyName"
                                                                            For Each nod6 As Xml.XmlNode In nod5ChildNodes
                                                                                nod6ChildNodes = nod6.ChildNodes
                                                                                strErrorField = nod6.Name

                                                                                If nod6.Name <> "#text" Then
                                                                                    Select Case nod6.Name
                                                                                        Case "Name"
                                                                                            ' The same two-slot, 50-character name rule applies
                                                                                            ' as for the declaring agent.
                                                                                            If Len(objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyName1) <= 0 Then
                                                                                                If Len(nod6.InnerText.Trim()) > 50 Then
                                                                                                    objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyName1 = Mid(nod6.InnerText.Trim(), 1, 50)
                                                                                                Else
                                                                                                    objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyName1 = nod6.InnerText.Trim()
                                                                                                End If
                                                                                            Else
                                                                                                If Len(objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyName2) <= 0 Then
                                                                                                    If Len(nod6.InnerText.Trim()) > 50 Then
                                                                                                        objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyName2 = Mid(nod6.InnerText.Trim(), 51, 50)
                                                                                                    Else
                                                                                                        objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyName2 = nod6.InnerText.Trim()
                                                                                                    End If
                                                                                                End If
                                                                                            End If
                                                                                    End Select
                                                                                End If
                                                                            Next
                                                                    End Select
                                                                End If
                                                            Next

                                                        ' The importer reads the same identification and
                                                        ' name children as the declaring agent, but its
                                                        ' names use 35-character slots instead of 50.
                                                        Case "ImporterParty"
                                                            objInNonPayment.Parties.Add(New TradEPermit.UC.Party(strJobNumber & strCRNumber & strUserID & "IM"))
                                                            objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).JobNumber = strJobNumber
                                                            objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).CRNumber = strCRNumber
                                                            objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).UserID = strUserID
                                                            objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).Type = "IM"

                                                            For Each nod5 As Xml.XmlNode In nod4ChildNodes
                                                                nod5ChildNodes = nod5.ChildNodes
                                                                strErrorField = nod5.Name

                                                                If nod5.Name <> "#text" Then
                                                                    Select Case nod5.Name
                                                                        Case "PartyIdentification"
                                                                            For Each nod6 As Xml.XmlNode In nod5ChildNodes
                                                                                nod6ChildNodes = nod6.ChildNodes
                                                                                strErrorField = nod6.Name

                                                                                ' Only ID children are read, and a later ID
                                                                                ' overwrites an earlier one. Text nodes never equal
                                                                                ' ID, so no separate #text guard is needed.
                                                                                If nod6.Name.Equals("ID") Then
                                                                                    objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyCRNumber = nod6.InnerText.Trim()
                                                                                End If
                                                                            Next

                                                                        Case "PartyName"
                                                                            For Each nod6 As Xml.XmlNode In nod5ChildNodes
                                                                                nod6ChildNodes = nod6.ChildNodes
                                                                                strErrorField = nod6.Name

                                                                                If nod6.Name <> "#text" Then
                                                                                    Select Case nod6.Name
                                                                                        Case "Name"
                                                                                            ' Importer names use 35-character slots. The first
                                                                                            ' Name is cut to 35 characters. A longer second Name
                                                                                            ' contributes characters 36 to 70; for example, a
                                                                                            ' 40-character second name gives its last 5
                                                                                            ' characters.
                                                                                            If Len(objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyName1) <= 0 Then
                                                                                                If Len(nod6.InnerText.Trim()) > 35 Then
                                                                                                    objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyName1 = Mid(nod6.InnerText.Trim(), 1, 35)
                                                                                                Else
                                                                                                    objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyName1 = nod6.InnerText.Trim()
                                                                                                End If
                                                                                            Else
                                                                                                If Len(objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyName2) <= 0 Then
                                                                                                    If Len(nod6.InnerText.Trim()) > 35 Then
                                                                                                        objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyName2 = Mid(nod6.InnerText.Trim(), 36, 35)
                                                                                                    Else
                                                                                                        objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyName2 = nod6.InnerText.Trim()
                                                                                                    End If
                                                                                                End If
                                                                                            End If
                                                                                    End Select
                                                                                End If
                                                                            Next

                                                                    End Select
                                                                End If
                                                            Next

                                                        ' The outward carrier agent is read like the
                                                        ' declaring agent, with Type CA. Its ID loop keeps
                                                        ' only ID children, as the importer's does.
                                                        Case "OutwardCarrierAgentParty"
                                                            objInNonPayment.Parties.Add(New TradEPermit.UC.Party(strJobNumber & strCRNumber & strUserID & "CA"))
                                                            objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).JobNumber = strJobNumber
                                                            objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).CRNumber = strCRNumber
                                                            objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).UserID = strUserID
                                                            objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).Type = "CA"

                                                            For Each nod5 As Xml.XmlNode In nod4ChildNodes
                                                                nod5ChildNodes = nod5.ChildNodes
                                                                strErrorField = nod5.Name

                                                                If nod5.Name <> "#text" Then
                                                                    Select Case nod5.Name
                                                                        Case "PartyIdentification"
                                                                            For Each nod6 As Xml.XmlNode In nod5ChildNodes
                                                                                nod6ChildNodes = nod6.ChildNodes
                                                                                strErrorField = nod6.Name

                                                                                ' Only ID children are read, and a later ID
                                                                                ' overwrites an earlier one.
                                                                                If nod6.Name.Equals("ID") Then
                                                                                    objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyCRNumber = nod6.InnerText.Trim()
                                                                                End If
                                                                            Next

                                                                        Case "PartyName"
                                                                            For Each nod6 As Xml.XmlNode In nod5ChildNodes
                                                                                nod6ChildNodes = nod6.ChildNodes
                                                                                strErrorField = nod6.Name

                                                                                If nod6.Name <> "#text" Then
                                                                                    Select Case nod6.Name
                                                                                        Case "Name"
                                                                                            ' The same two-slot, 50-character name rule applies
                                                                                            ' as for the declaring agent.
                                                                                            If Len(objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyName1) <= 0 Then
                                                                                                If Len(nod6.InnerText.Trim()) > 50 Then
                                                                                                    objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyName1 = Mid(nod6.InnerText.Trim(), 1, 50)
                                                                                                Else
                                                                                                    objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyName1 = nod6.InnerText.Trim()
                                                                                                End If
                                                                                            Else
                                                                                                If Len(objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyName2) <= 0 Then
                                                                                                    If Len(nod6.InnerText.Trim()) > 50 Then
                                                                                                        objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyName2 = Mid(nod6.InnerText.Trim(), 51, 50)
                                                                                                    Else
                                                                                                        objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyName2 = nod6.InnerText.Trim()
                                                                                                    End If
                                                                                                End If
                                                                                            End If
                                                                                    End Select
                                                                                End If
                                                                            Next
                                                                    End Select
                                                                End If
                                                            Next

                                                        ' The exporter nests its identification and name one
                                                        ' level deeper, under PartyDetail, and also reads an
                                                        ' address. Among the parties, only it and the
                                                        ' consignee fill address fields.
                                                        Case "ExporterParty"
                                                            objInNonPayment.Parties.Add(New TradEPermit.UC.Party(strJobNumber & strCRNumber & strUserID & "EX"))
                                                            objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).JobNumber = strJobNumber
                                                            objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).CRNumber = strCRNumber
                                                            objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).UserID = strUserID
                                                            objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).Type = "EX"

                                                            For Each nod5 As Xml.XmlNode In nod4ChildNodes
                                                                nod5ChildNodes = nod5.ChildNodes
                                                                strErrorField = nod5.Name

                                                                If nod5.Name <> "#text" Then
                                                                    Select Case nod5.Name
                                                                        Case "PartyDetail"
                                                                            For Each nod6 As Xml.XmlNode In nod5ChildNodes
                                                                                nod6ChildNodes = nod6.ChildNodes
                                                                                strErrorField = nod6.Name

                                                                                If nod6.Name <> "#text" Then
                                                                                    Select Case nod6.Name
                                                                                        Case "PartyIdentification"
                                                                                            For Each nod7 As Xml.XmlNode In nod6ChildNodes
                                                                                                strErrorField = nod7.Name

                                                                                                If nod7.Name <> "#text" Then
                                                                                                    Select Case nod7.Name
                                                                                                        Case "ID"
                                                                                                            objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyCRNumber = nod6.InnerText.Trim()
                                                                                                    End Select
                                                                                                End If
                                                                                            Next

                                                                                        Case "PartyName"
                                                                                            For Each nod7 As Xml.XmlNode In nod6ChildNodes
                                                                                                strErrorField = nod7.Name

                                                                                                If nod7.Name <> "#text" Then
                                                                                                    Select Case nod7.Name
                                                                                                        Case "Name"
                                                                                                            ' Exporter names follow the importer's rule. There
                                                                                                            ' are two 35-character slots: the first name is cut
                                                                                                            ' to 35 characters, and a longer second name
                                                                                                            ' contributes its characters 36 to 70.
                                                                                                            If Len(objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyName1) <= 0 Then
                                                                                                                If Len(nod7.InnerText.Trim()) > 35 Then
                                                                                                                    objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyName1 = Mid(nod7.InnerText.Trim(), 1, 35)
                                                                                                                Else
                                                                                                                    objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyName1 = nod7.InnerText.Trim()
                                                                                                                End If
                                                                                                            Else
                                                                                                                If Len(objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyName2) <= 0 Then
                                                                                                                    If Len(nod7.InnerText.Trim()) > 35 Then
                                                                                                                        objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyName2 = Mid(nod7.InnerText.Trim(), 36, 35)
                                                                                                                    Else
                                                                                                                        objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyName2 = nod7.InnerText.Trim()
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                    End Select
                                                                                                End If
                                                                                            Next
                                                                                    End Select
                                                                                End If
                                                                            Next

                                                                        ' This loop has no #text guard; text children match
                                                                        ' no Case and are skipped.
                                                                        Case "AddressLine"
                                                                            For Each nod6 As Xml.XmlNode In nod5ChildNodes
                                                                                strErrorField = nod6.Name

                                                                                Select Case nod6.Name
                                                                                    Case "Line"
                                                                                        ' Address lines fill PartyAddress1 and then
                                                                                        ' PartyAddress2, with no length cut. A third Line is
                                                                                        ' dropped, and an empty Line leaves its slot open
                                                                                        ' for the next one.
                                                                                        If Len(objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyAddress1) <= 0 Then
                                                                                            objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyAddress1 = nod6.InnerText.Trim()
                                                                                        Else
                                                                                            If Len(objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyAddress2) <= 0 Then
                                                                                                objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyAddress2 = nod6.InnerText.Trim()
                                                                                            End If
                                                                                        End If
                                                                                    Case "CityName"
                                                                                        ' City, subentity, postal zone and country are
                                                                                        ' single values, so a repeated element overwrites
                                                                                        ' the earlier one.
                                                                                        objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).CityName = nod6.InnerText.Trim()

                                                                                    Case "CountrySubentityCode"
                                                                                        objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).CountrySubentityCode = nod6.InnerText.Trim()

                                                                                    Case "CountrySubentity"
                                                                                        objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).CountrySubentity = nod6.InnerText.Trim()

                                                                                    Case "PostalZone"
                                                                                        objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PostalZone = nod6.InnerText.Trim()

                                                                                    Case "CountryCode"
                                                                                        objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).CountryCode = nod6.InnerText.Trim()
                                                                                End Select
                                                                            Next

                                                                    End Select
                                                                End If
                                                            Next

                                                        ' The consignee has no identification branch. Only
                                                        ' its names and address are read, so its
                                                        ' PartyCRNumber is never set here.
                                                        Case "ConsigneeParty"
                                                            objInNonPayment.Parties.Add(New TradEPermit.UC.Party(strJobNumber & strCRNumber & strUserID & "CN"))
                                                            objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).JobNumber = strJobNumber
                                                            objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).CRNumber = strCRNumber
                                                            objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).UserID = strUserID
                                                            objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).Type = "CN"

                                                            For Each nod5 As Xml.XmlNode In nod4ChildNodes
                                                                nod5ChildNodes = nod5.ChildNodes
                                                                strErrorField = nod5.Name

                                                                If nod5.Name <> "#text" Then
                                                                    Select Case nod5.Name
                                                                        Case "PartyName"
                                                                            For Each nod6 As Xml.XmlNode In nod5ChildNodes
                                                                                nod6ChildNodes = nod6.ChildNodes
                                                                                strErrorField = nod6.Name

                                                                                If nod6.Name <> "#text" Then
                                                                                    Select Case nod6.Name
                                                                                        Case "Name"
                                                                                            ' The consignee has three 35-character name slots. A
                                                                                            ' longer third Name contributes characters 71 to
                                                                                            ' 105; an 80-character third name gives characters
                                                                                            ' 71 to 80. A fourth Name is dropped.
                                                                                            If Len(objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyName1) <= 0 Then
                                                                                                If Len(nod6.InnerText.Trim()) > 35 Then
                                                                                                    objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyName1 = Mid(nod6.InnerText.Trim(), 1, 35)
                                                                                                Else
                                                                                                    objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyName1 = nod6.InnerText.Trim()
                                                                                                End If
                                                                                            Else
                                                                                                If Len(objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyName2) <= 0 Then
                                                                                                    If Len(nod6.InnerText.Trim()) > 35 Then
                                                                                                        objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyName2 = Mid(nod6.InnerText.Trim(), 36, 35)
                                                                                                    Else
                                                                                                        objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyName2 = nod6.InnerText.Trim()
                                                                                                    End If
                                                                                                Else
                                                                                                    If Len(objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyName3) <= 0 Then
                                                                                                        If Len(nod6.InnerText.Trim()) > 35 Then
                                                                                                            objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyName3 = Mid(nod6.InnerText.Trim(), 71, 35)
                                                                                                        Else
                                                                                                            objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyName3 = nod6.InnerText.Trim()
                                                                                                        End If
                                                                                                    End If
                                                                                                End If
                                                                                            End If
                                                                                    End Select
                                                                                End If
                                                                            Next

                                                                        ' The consignee address uses the same children as
                                                                        ' the exporter's: two Line slots, then single city,
                                                                        ' subentity, postal zone and country values.
                                                                        Case "AddressLine"
                                                                            For Each nod6 As Xml.XmlNode In nod5ChildNodes
                                                                                strErrorField = nod6.Name

                                                                                Select Case nod6.Name
                                                                                    Case "Line"
                                                                                        ' The same two-slot address rule applies as for the
                                                                                        ' exporter.
                                                                                        If Len(objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyAddress1) <= 0 Then
                                                                                            objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyAddress1 = nod6.InnerText.Trim()
                                                                                        Else
                                                                                            If Len(objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyAddress2) <= 0 Then
                                                                                                objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyAddress2 = nod6.InnerText.Trim()
                                                                                            End If
                                                                                        End If

                                                                                    Case "CityName"
                                                                                        objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).CityName = nod6.InnerText.Trim()

                                                                                    Case "CountrySubentityCode"
                                                                                        objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).CountrySubentityCode = nod6.InnerText.Trim()

                                                                                    Case "CountrySubentity"
                                                                                        objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).CountrySubentity = nod6.InnerText.Trim()

                                                                                    Case "PostalZone"
                                                                                        objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PostalZone = nod6.InnerText.Trim()

                                                                                    Case "CountryCode"
                                                                                        objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).CountryCode = nod6.InnerText.Trim()
                                                                                End Select
                                                                            Next
                                                                    End Select
                                                                End If
                                                            Next

                                                        ' The claimant reads an identification and names
                                                        ' under PartyDetail, plus an IC number and a
                                                        ' fallback name from ClaimantInformation. Element
                                                        ' order decides the names. If ClaimantInformation
                                                        ' comes first, its Name takes PartyName1, and the
                                                        ' first PartyDetail name then lands in PartyName2.
                                                        Case "ClaimantParty"
                                                            objInNonPayment.Parties.Add(New TradEPermit.UC.Party(strJobNumber & strCRNumber & strUserID & "CC"))
                                                            objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).JobNumber = strJobNumber
                                                            objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).CRNumber = strCRNumber
                                                            objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).UserID = strUserID
                                                            objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).Type = "CC"

                                                            For Each nod5 As Xml.XmlNode In nod4ChildNodes
                                                                nod5ChildNodes = nod5.ChildNodes
                                                                strErrorField = nod5.Name

                                                                If nod5.Name <> "#text" Then
                                                                    Select Case nod5.Name
                                                                        Case "PartyDetail"
                                                                            For Each nod6 As Xml.XmlNode In nod5ChildNodes
                                                                                nod6ChildNodes = nod6.ChildNodes
                                                                                strErrorField = nod6.Name

                                                                                If nod6.Name <> "#text" Then
                                                                                    Select Case nod6.Name
                                                                                        Case "PartyIdentification"
                                                                                            For Each nod7 As Xml.XmlNode In nod6ChildNodes
                                                                                                nod7ChildNodes = nod7.ChildNodes
                                                                                                strErrorField = nod7.Name

                                                                                                ' Only ID children are read, and a later ID
                                                                                                ' overwrites an earlier one.
                                                                                                If nod7.Name.Equals("ID") Then
                                                                                                    objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyCRNumber = nod7.InnerText.Trim()
                                                                                                End If
                                                                                            Next

                                                                                        Case "PartyName"
                                                                                            For Each nod7 As Xml.XmlNode In nod6ChildNodes
                                                                                                nod7ChildNodes = nod7.ChildNodes
                                                                                                strErrorField = nod7.Name

                                                                                                If nod7.Name <> "#text" Then
                                                                                                    Select Case nod7.Name
                                                                                                        ' Claimant names under PartyDetail use the
                                                                                                        ' 50-character two-slot rule of the declaring agent,
                                                                                                        ' not the 35-character rule used for the exporter's
                                                                                                        ' PartyDetail names.
                                                                                                        Case "Name"
                                                                                                            If Len(objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyName1) <= 0 Then
                                                                                                                If Len(nod7.InnerText.Trim()) > 50 Then
                                                                                                                    objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyName1 = Mid(nod7.InnerText.Trim(), 1, 50)
                                                                                                                Else
                                                                                                                    objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyName1 = nod7.InnerText.Trim()
                                                                                                                End If
                                                                                                            Else
                                                                                                                If Len(objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyName2) <= 0 Then
                                                                                                                    If Len(nod7.InnerText.Trim()) > 50 Then
                                                                                                                        objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyName2 = Mid(nod7.InnerText.Trim(), 51, 50)
                                                                                                                    Else
                                                                                                                        objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyName2 = nod7.InnerText.Trim()
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                    End Select
                                                                                                End If
                                                                                            Next

                                                                                    End Select
                                                                                End If
                                                                            Next

                                                                        Case "ClaimantInformation"
                                                                            For Each nod6 As Xml.XmlNode In nod5ChildNodes
                                                                                nod6ChildNodes = nod6.ChildNodes
                                                                                strErrorField = nod6.Name

                                                                                If nod6.Name <> "#text" Then
                                                                                    Select Case nod6.Name
                                                                                        Case "CodeValue"
                                                                                            objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).ICNumber = nod6.InnerText.Trim()

                                                                                        Case "Name"
                                                                                            ' ClaimantInformation's Name fills PartyName1 only
                                                                                            ' while it is still empty, so a name already taken
                                                                                            ' from PartyDetail wins. An empty Name is ignored.
                                                                                            If Len(objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyName1) <= 0 Then
                                                                                                If Len(nod6.InnerText.Trim()) > 0 Then
                                                                                                    objInNonPayment.Parties(objInNonPayment.Parties.Count - 1).PartyName1 = nod6.InnerText.Trim()
                                                                                                End If
                                                                                            End If
                                                                                    End Select
                                                                                End If
                                                                            Next
                                                                    End Select
                                                                End If
                                                            Next

                                                    End Select
                                                End If
                                            Next

                                        Case "Licence"
                                            ' intLicences starts at 1, so this test admits the
                                            ' first four Licence elements, and nothing is added
                                            ' from the fifth on. The counter still advances for
                                            ' skipped elements, which has no effect because it
                                            ' only ever grows.
                                            If intLicences < 5 Then
                                                ' Licences are addressed through Count - 1 rather
                                                ' than through intLicences, so the writes below
                                                ' always reach the entry just appended, whatever the
                                                ' list held before.
                                                objInNonPayment.Licences.Add(New TradEPermit.UC.Licence)
                                                objInNonPayment.Licences(objInNonPayment.Licences.Count - 1).JobNumber = strJobNumber
                                                objInNonPayment.Licences(objInNonPayment.Licences.Count - 1).CRNumber = strCRNumber
                                                objInNonPayment.Licences(objInNonPayment.Licences.Count - 1).UserID = strUserID
                                                ' IDNumber takes the InnerText of the whole Licence
                                                ' element, which joins the text of all its
                                                ' descendants. A Licence with child elements yields
                                                ' their texts run together, with no separator.
                                                objInNonPayment.Licences(objInNonPayment.Licences.Count - 1).IDNumber = nod3.InnerText.Trim()
                                                objInNonPayment.Licences(objInNonPayment.Licences.Count - 1).SequenceNumber = intLicences + 1

                                            End If

                                            intLicences = intLicences + 1

                                        Case "SupportingDocumentReference"
                                            ' At most ten supporting documents are kept, while the
                                            ' counter runs from 0 to 9. Later ones are skipped
                                            ' without error and are not counted.
                                            If intSupportingDocs < 10 Then
                                                ' The document is built in a local object and
                                                ' appended only after its children are read. No
                                                ' index into SupportingDocRefs is involved, so
                                                ' entries already in the list do not disturb it.
                                                Dim objSupportingDocs As New TradEPermit.UC.SupportingDocRef
                                                objSupportingDocs.JobNumber = strJobNumber
                                                objSupportingDocs.CRNumber = strCRNumber
                                                objSupportingDocs.UserID = strUserID
                                                ' Document sequence numbers are 1-based and follow
                                                ' the order of acceptance.
                                                objSupportingDocs.SequenceNumber = intSupportingDocs + 1

                                                For Each nod4 As Xml.XmlNode In nod3ChildNodes
                                                    nod4ChildNodes = nod4.ChildNodes
                                                    strErrorField = nod4.Name

                                                    If nod4.Name <> "#text" Then
                                                        Select Case nod4.Name
                                                            ' A repeated DocumentID or Filename overwrites the
                                                            ' earlier one. A reference with neither child is
                                                            ' still appended, carrying only its keys and
                                                            ' sequence number.
                                                            Case "DocumentID"
                                                                objSupportingDocs.DocumentID = nod4.InnerText.Trim()
                                                            Case "Filename"
                                                                objSupportingDocs.FileName = nod4.InnerText.Trim()

                                                        End Select
                                                    End If
                                                Next

                                                objInNonPayment.SupportingDocRefs.Add(objSupportingDocs)

                                                intSupportingDocs = intSupportingDocs + 1
                                            End If

                                        Case "Invoice"
                                            ' The invoice object is built before the cap check.
                                            ' Past the twentieth Invoice, it is simply discarded.
                                            Dim objInvoice As New TradEPermit.UC.Invoice
                                            objInvoice.JobNumber = strJobNumber
                                            objInvoice.CRNumber = strCRNumber
                                            objInvoice.UserID = strUserID

                                            ' At most 20 invoices are kept per declaration,
                                            ' numbered 1 to 20 in document order.
                                            If intInvoice < 20 Then
                                                ' SequenceNumber is set only inside the cap branch,
                                                ' so an invoice beyond the twentieth never receives
                                                ' one before it is discarded.
                                                objInvoice.SequenceNumber = intInvoice + 1

                                                ' The invoice is built locally and appended after
                                                ' this loop. A value that fails to parse here
                                                ' therefore leaves no partial invoice in Invoices.
                                                For Each nod4 As Xml.XmlNode In nod3ChildNodes
                                                    nod4ChildNodes = nod4.ChildNodes
                                                    strErrorField = nod4.Name

                                                    If nod4.Name <> "#text" Then
                                                        Select Case nod4.Name
                                                            Case "InvoiceNumber"
                                                                objInvoice.InvoiceNumber = nod4.InnerText.Trim()
                                                            ' All of the first 8 characters must be digits that
                                                            ' form a real calendar date. A month of 13 or a day
                                                            ' of 32 makes the DateTime constructor raise
                                                            ' ArgumentOutOfRangeException, which aborts the
                                                            ' whole save.
                                                            Case "InvoiceDate"
                                                                ' The invoice date is read as yyyyMMdd from the
                                                                ' first 8 characters; fewer characters raise
                                                                ' ArgumentOutOfRangeException.
                                                                objInvoice.InvoiceDate = New DateTime(Convert.ToInt32(nod4.InnerText.Trim.Substring(0, 4)), Convert.ToInt32(nod4.InnerText.Trim.Substring(4, 2)), Convert.ToInt32(nod4.InnerText.Trim.Substring(6, 2)))

                                                            ' Only CodeValue and Name are read from the supplier
                                                            ' party, and a repeated CodeValue overwrites the
                                                            ' earlier one.
                                                            Case "SupplierManufacturerParty"
                                                                For Each nod5 As Xml.XmlNode In nod4ChildNodes
                                                                    nod5ChildNodes = nod5.ChildNodes
                                                                    strErrorField = nod5.Name

                                                                    If nod5.Name <> "#text" Then
                                                                        Select Case nod5.Name
                                                                            Case "CodeValue"
                                                                                objInvoice.SupplierManufacturerCode = nod5.InnerText.Trim()

                                                                            Case "Name"
                                                                                ' There are two supplier name slots, filled in order
                                                                                ' with no length cut. A third Name is dropped.
                                                                                If Len(objInvoice.SupplierManufacturerName1) <= 0 Then
                                                                                    objInvoice.SupplierManufacturerName1 = nod5.InnerText.Trim()
                                                                                Else
                                                                                    If Len(objInvoice.SupplierManufacturerName2) <= 0 Then
                                                                                        objInvoice.SupplierManufacturerName2 = nod5.InnerText.Trim()
                                                                                    End If
                                                                                End If

                                                                        End Select
                                                                    End If
                                                                Next

                                                            Case "UnitPriceTermValue"
                                                                objInvoice.UnitPriceTermType = nod4.InnerText.Trim()
                                                            Case "UnitPriceTermType"
                                                                objInvoice.UnitPriceTermType = nod4.InnerText.Trim()

                                                            ' The total is read from Amount and ExchangeRate,
                                                            ' both parsed as Double under the current culture.
                                                            ' An empty Amount raises FormatException before its
                                                            ' currency attribute is reached.
                                                            Case "TotalInvoiceValue"
                                                                For Each nod5 As Xml.XmlNode In nod4ChildNodes
                                                                    nod5ChildNodes = nod5.ChildNodes
                                                                    strErrorField = nod5.Name

                                                                    If nod5.Name <> "#text" Then
                                                                        Select Case nod5.Name
                                                                            Case "Amount"
                                                                                objInvoice.TotalInvoiceAmount = Convert.ToDouble(nod5.InnerText.Trim())

                                                                                ' The currency is found by scanning every attribute
                                                                                ' for currencyID. Its position among the attributes
                                                                                ' does not matter, and a missing one just leaves the
                                                                                ' code unset. The item-level readers further down
                                                                                ' check only the first attribute.
                                                                                For Each objAttribute As Xml.XmlAttribute In nod5.Attributes
                                                                                    ' The attribute is matched by its full name, so a
                                                                                    ' prefixed attribute such as x:currencyID does not
                                                                                    ' match and leaves the currency unset.
                                                                                    If objAttribute.Name = "currencyID" Then
                                                                                        objInvoice.TotalInvoiceCurrencyCode = objAttribute.Value
                                                                                    End If
                                                                                Next
                                                                            Case "ExchangeRate"
                                                                                objInvoice.TotalInvoiceExchangeRate = Convert.ToDouble(nod5.InnerText.Trim())
                                                                        End Select
                                                                    End If
                                                                Next

                                                            ' FreightCharge has the same Amount and ExchangeRate
                                                            ' children as the total, plus ChargePercent, and all
                                                            ' three are parsed as Double.
                                                            Case "FreightCharge"
                                                                For Each nod5 As Xml.XmlNode In nod4ChildNodes
                                                                    nod5ChildNodes = nod5.ChildNodes
                                                                    strErrorField = nod5.Name

                                                                    If nod5.Name <> "#text" Then
                                                                        Select Case nod5.Name
                                                                            Case "Amount"
                                                                                objInvoice.FreightChargeAmount = Convert.ToDouble(nod5.InnerText.Trim())

                                                                                ' The currency is found by scanning every attribute,
                                                                                ' as for the total invoice value.
                                                                                For Each objAttribute As Xml.XmlAttribute In nod5.Attributes
                                                                                    If objAttribute.Name = "currencyID" Then
                                                                                        objInvoice.FreightChargeCurrencyCode = objAttribute.Value
                                                                                    End If
                                                                                Next
                                                                            Case "ExchangeRate"
                                                                                objInvoice.FreightChargeExchangeRate = Convert.ToDouble(nod5.InnerText.Trim())
                                                                            Case "ChargePercent"
                                                                                objInvoice.FreightChargePercent = Convert.ToDouble(nod5.InnerText.Trim())
                                                                        End Select
                                                                    End If
                                                                Next

                                                            ' InsuranceCharge follows the FreightCharge layout
                                                            ' and fills the insurance fields of the invoice.
                                                            Case "InsuranceCharge"
                                                                For Each nod5 As Xml.XmlNode In nod4ChildNodes
                                                                    nod5ChildNodes = nod5.ChildNodes
                                                                    strErrorField = nod5.Name

                                                                    If nod5.Name <> "#text" Then
                                                                        Select Case nod5.Name
                                                                            Case "Amount"
                                                                                objInvoice.InsuranceChargeAmount = Convert.ToDouble(nod5.InnerText.Trim())

                                                                                ' The currency is found by scanning every attribute,
                                                                                ' as for the total invoice value.
                                                                                For Each objAttribute As Xml.XmlAttribute In nod5.Attributes
                                                                                    If objAttribute.Name = "currencyID" Then
                                                                                        objInvoice.InsuranceChargeCurrencyCode = objAttribute.Value
                                                                                    End If
                                                                                Next
                                                                            Case "ExchangeRate"
                                                                                objInvoice.InsuranceChargeExchangeRate = Convert.ToDouble(nod5.InnerText.Trim())
                                                                            Case "ChargePercent"
                                                                                objInvoice.InsuranceChargePercent = Convert.ToDouble(nod5.InnerText.Trim())
                                                                        End Select
                                                                    End If
                                                                Next

                                                            ' OtherTaxableCharge follows the FreightCharge
                                                            ' layout and fills the other-taxable-charge fields
                                                            ' of the invoice.
                                                            Case "OtherTaxableCharge"
                                                                Select Case nod4.Name
                                                                    Case "OtherTaxableCharge"
                                                                        For Each nod5 As Xml.XmlNode In nod4ChildNodes
                                                                            nod5ChildNodes = nod5.ChildNodes
                                                                            strErrorField = nod5.Name

                                                                            If nod5.Name <> "#text" Then
                                                                                Select Case nod5.Name
                                                                                    Case "Amount"
                                                                                        objInvoice.OtherTaxableChargeAmount = Convert.ToDouble(nod5.InnerText.Trim())

                                                                                        ' The currency is found by scanning every attribute,
                                                                                        ' as for the total invoice value.
                                                                                        For Each objAttribute As Xml.XmlAttribute In nod5.Attributes
                                                                                            If objAttribute.Name = "currencyID" Then
                                                                                                objInvoice.OtherTaxableChargeCurrencyCode = objAttribute.Value
                                                                                            End If
                                                                                        Next
                                                                                    Case "ExchangeRate"
                                                                                        objInvoice.OtherTaxableChargeExchangeRate = Convert.ToDouble(nod5.InnerText.Trim())
                                                                                    Case "ChargePercent"
                                                                                        objInvoice.OtherTaxableChargePercent = Convert.ToDouble(nod5.InnerText.Trim())
                                                                                End Select
                                                                            End If
                                                                        Next
                                                                End Select
                                                        End Select
                                                    End If
                                                Next

                                                ' The invoice is added only after all its children
                                                ' are read, and only while under the cap.
                                                objInNonPayment.Invoices.Add(objInvoice)

                                                ' The counter advances only for kept invoices, so
                                                ' their SequenceNumber values run from 1 to 20
                                                ' without gaps.
                                                intInvoice = intInvoice + 1

                                            End If

                                        Case "Item"
                                            ' At most 50 items are kept, and later Item elements
                                            ' are skipped whole. Items(intItems) relies on the
                                            ' Items list being empty when the method was called.
                                            If intItems < 50 Then
                                                ' The item is appended before its children are read
                                                ' and is filled through Items(intItems). If a value
                                                ' such as a quantity fails to parse, the method
                                                ' stops with this item already in the list, partly
                                                ' filled.
                                                objInNonPayment.Items.Add(New TradEPermit.UC.Item)
                                                objInNonPayment.Items(intItems).JobNumber = strJobNumber
                                                objInNonPayment.Items(intItems).CRNumber = strCRNumber
                                                objInNonPayment.Items(intItems).UserID = strUserID
                                                objInNonPayment.Items(intItems).SequenceNumber = intItems + 1

                                                For Each nod4 As Xml.XmlNode In nod3ChildNodes
                                                    nod4ChildNodes = nod4.ChildNodes
                                                    strErrorField = nod4.Name

                                                    If nod4.Name <> "#text" Then
                                                        Select Case nod4.Name
                                                            ' The item number is parsed as Int32, so 1.0 or an
                                                            ' empty element raises FormatException and stops the
                                                            ' whole parse.
                                                            Case "ItemSequenceNumeric"
                                                                ' ItemSequenceNumeric replaces only the item's own
                                                                ' SequenceNumber. Child rows such as descriptions,
                                                                ' CASC products, additionals and marks take intItems
                                                                ' + 1 as their ItemNumber. If the input numbers
                                                                ' items differently from their position, parent and
                                                                ' children therefore carry different numbers.
                                                                objInNonPayment.Items(intItems).SequenceNumber = Convert.ToInt32(nod4.InnerText.Trim())

                                                            Case "ItemHarmonizedSystemCode"
                                                                objInNonPayment.Items(intItems).HSCode = nod4.InnerText.Trim()

                                                            Case "GoodsDescription"
                                                                ' Each GoodsDescription element appends its own
                                                                ' ItemDescription of type GDS. It is addressed by
                                                                ' intItemDescription, which restarts at 0 for every
                                                                ' item.
                                                                Dim objHSCDescription As New TradEPermit.UC.ItemDescription

                                                                objInNonPayment.Items(intItems).ItemDescriptions.Add(objHSCDescription)
                                                                objInNonPayment.Items(intItems).ItemDescriptions(intItemDescription).DescriptionType = "GDS"
                                                                objInNonPayment.Items(intItems).ItemDescriptions(intItemDescription).JobNumber = strJobNumber
                                                                objInNonPayment.Items(intItems).ItemDescriptions(intItemDescription).CRNumber = strCRNumber
                                                                objInNonPayment.Items(intItems).ItemDescriptions(intItemDescription).UserID = strUserID
                                                                objInNonPayment.Items(intItems).ItemDescriptions(intItemDescription).ItemNumber = intItems + 1

                                                                ' The text is cut into up to eleven 50-character
                                                                ' parts: Description1 from character 1, Description2
                                                                ' from 51, and so on up to Description11 from 501.
                                                                ' Text beyond character 550 is dropped. Example: a
                                                                ' 120-character description fills Description1 with
                                                                ' characters 1 to 50, Description2 with 51 to 100,
                                                                ' and Description3 with 101 to 120.
                                                                If Len(objInNonPayment.Items(intItems).ItemDescriptions(intItemDescription).Description1) <= 0 Then
                                                                    ' SequenceNumber receives the same 1-based value in
                                                                    ' every block below, so repeating it changes
                                                                    ' nothing.
                                                                    objInNonPayment.Items(intItems).ItemDescriptions(intItemDescription).SequenceNumber = intItemDescription + 1

                                                                    If Len(nod4.InnerText.Trim()) > 50 Then
                                                                        objInNonPayment.Items(intItems).ItemDescriptions(intItemDescription).Description1 = Mid(nod4.InnerText.Trim(), 1, 50)
                                                                    Else
                                                                        objInNonPayment.Items(intItems).ItemDescriptions(intItemDescription).Description1 = nod4.InnerText.Trim()
                                                                    End If
                                                                End If

                                                                ' Each later slot is written only when the text
                                                                ' reaches past that slot's start, so shorter text
                                                                ' leaves the slot unset. Example: a 60-character
                                                                ' text writes characters 51 to 60 into Description2
                                                                ' and leaves Description3 to Description11
                                                                ' untouched.
                                                                If Len(objInNonPayment.Items(intItems).ItemDescriptions(intItemDescription).Description2) <= 0 Then
                                                                    objInNonPayment.Items(intItems).ItemDescriptions(intItemDescription).SequenceNumber = intItemDescription + 1

                                                                    If Len(nod4.InnerText.Trim()) > 50 Then
                                                                        objInNonPayment.Items(intItems).ItemDescriptions(intItemDescription).Description2 = Mid(nod4.InnerText.Trim(), 51, 50)
                                                                    End If
                                                                End If

                                                                If Len(objInNonPayment.Items(intItems).ItemDescriptions(intItemDescription).Description3) <= 0 Then
                                                                    objInNonPayment.Items(intItems).ItemDescriptions(intItemDescription).SequenceNumber = intItemDescription + 1

                                                                    ' Example: a 101-character text passes this test,
                                                                    ' and Description3 receives only its last character.
                                                                    If Len(nod4.InnerText.Trim()) > 100 Then
                                                                        objInNonPayment.Items(intItems).ItemDescriptions(intItemDescription).Description3 = Mid(nod4.InnerText.Trim(), 101, 50)
                                                                    End If
                                                                End If

                                                                If Len(objInNonPayment.Items(intItems).ItemDescriptions(intItemDescription).Description4) <= 0 Then
                                                                    objInNonPayment.Items(intItems).ItemDescriptions(intItemDescription).SequenceNumber = intItemDescription + 1

                                                                    If Len(nod4.InnerText.Trim()) > 150 Then
                                                                        objInNonPayment.Items(intItems).ItemDescriptions(intItemDescription).Description4 = Mid(nod4.InnerText.Trim(), 151, 50)
                                                                    End If
                                                                End If

                                                                If Len(objInNonPayment.Items(intItems).ItemDescriptions(intItemDescription).Description5) <= 0 Then
                                                                    objInNonPayment.Items(intItems).ItemDescriptions(intItemDescription).SequenceNumber = intItemDescription + 1

                                                                    If Len(nod4.InnerText.Trim()) > 200 Then
                                                                        objInNonPayment.Items(intItems).ItemDescriptions(intItemDescription).Description5 = Mid(nod4.InnerText.Trim(), 201, 50)
                                                                    End If
                                                                End If

                                                                If Len(objInNonPayment.Items(intItems).ItemDescriptions(intItemDescription).Description6) <= 0 Then
                                                                    objInNonPayment.Items(intItems).ItemDescriptions(intItemDescription).SequenceNumber = intItemDescription + 1

                                                                    If Len(nod4.InnerText.Trim()) > 250 Then
                                                                        objInNonPayment.Items(intItems).ItemDescriptions(intItemDescription).Description6 = Mid(nod4.InnerText.Trim(), 251, 50)
                                                                    End If
                                                                End If

                                                                If Len(objInNonPayment.Items(intItems).ItemDescriptions(intItemDescription).Description7) <= 0 Then
                                                                    objInNonPayment.Items(intItems).ItemDescriptions(intItemDescription).SequenceNumber = intItemDescription + 1

                                                                    If Len(nod4.InnerText.Trim()) > 300 Then
                                                                        objInNonPayment.Items(intItems).ItemDescriptions(intItemDescription).Description7 = Mid(nod4.InnerText.Trim(), 301, 50)
                                                                    End If
                                                                End If

                                                                If Len(objInNonPayment.Items(intItems).ItemDescriptions(intItemDescription).Description8) <= 0 Then
                                                                    objInNonPayment.Items(intItems).ItemDescriptions(intItemDescription).SequenceNumber = intItemDescription + 1

                                                                    If Len(nod4.InnerText.Trim()) > 350 Then
                                                                        objInNonPayment.Items(intItems).ItemDescriptions(intItemDescription).Description8 = Mid(nod4.InnerText.Trim(), 351, 50)
                                                                    End If
                                                                End If

                                                                If Len(objInNonPayment.Items(intItems).ItemDescriptions(intItemDescription).Description9) <= 0 Then
                                                                    objInNonPayment.Items(intItems).ItemDescriptions(intItemDescription).SequenceNumber = intItemDescription + 1

                                                                    If Len(nod4.InnerText.Trim()) > 400 Then
                                                                        objInNonPayment.Items(intItems).ItemDescriptions(intItemDescription).Description9 = Mid(nod4.InnerText.Trim(), 401, 50)
                                                                    End If
                                                                End If

                                                                If Len(objInNonPayment.Items(intItems).ItemDescriptions(intItemDescription).Description10) <= 0 Then
                                                                    objInNonPayment.Items(intItems).ItemDescriptions(intItemDescription).SequenceNumber = intItemDescription + 1

                                                                    If Len(nod4.InnerText.Trim()) > 450 Then
                                                                        objInNonPayment.Items(intItems).ItemDescriptions(intItemDescription).Description10 = Mid(nod4.InnerText.Trim(), 451, 50)
                                                                    End If
                                                                End If

                                                                If Len(objInNonPayment.Items(intItems).ItemDescriptions(intItemDescription).Description11) <= 0 Then
                                                                    objInNonPayment.Items(intItems).ItemDescriptions(intItemDescription).SequenceNumber = intItemDescription + 1

                                                                    ' Example: a 600-character text fills Description11
                                                                    ' with characters 501 to 550, and characters 551 to
                                                                    ' 600 are not stored anywhere.
                                                                    If Len(nod4.InnerText.Trim()) > 500 Then
                                                                        objInNonPayment.Items(intItems).ItemDescriptions(intItemDescription).Description11 = Mid(nod4.InnerText.Trim(), 501, 50)
                                                                    End If
                                                                End If

                                                                ' The counter advances once per GoodsDescription
                                                                ' element, keeping the next Add and its indexed
                                                                ' writes on the same entry.
                                                                intItemDescription = intItemDescription + 1

                                                            Case "ItemQuantity"
                                                                For Each nod5 As Xml.XmlNode In nod4ChildNodes
                                                                    nod5ChildNodes = nod5.ChildNodes
                                                                    strErrorField = nod5.Name

                                                                    If nod5.Name <> "#text" Then
                                                                        Select Case nod5.Name
                                                                            Case "HarmonizedSystemQuantity"
                                                                                objInNonPayment.Items(intItems).ItemQuantity = Convert.ToDouble(nod5.InnerText.Trim())

                                                                                ' The unit code is read from the first attribute
                                                                                ' only. If the element has no attribute, or the
                                                                                ' first one is not unitCode, the unit of measure
                                                                                ' stays unset. The same rule applies to every
                                                                                ' Attributes(0) read below.
                                                                                If nod5.Attributes.Count > 0 AndAlso nod5.Attributes(0).Name = "unitCode" Then
                                                                                    objInNonPayment.Items(intItems).ItemUOM = nod5.Attributes(0).Value
                                                                                End If
                                                                            Case "TotalDutiableQuantity"
                                                                                objInNonPayment.Items(intItems).TotalDutiableQuantity = Convert.ToDouble(nod5.InnerText.Trim())

                                                                                If nod5.Attributes.Count > 0 AndAlso nod5.Attributes(0).Name = "unitCode" Then
                                                                                    objInNonPayment.Items(intItems).TotalDutiableUOM = nod5.Attributes(0).Value
                                                                                End If
                                                                            Case "DutiableQuantity"
                                                                                objInNonPayment.Items(intItems).DutiableQuantity = Convert.ToDouble(nod5.InnerText.Trim())

                                                                                If nod5.Attributes.Count > 0 AndAlso nod5.Attributes(0).Name = "unitCode" Then
                                                                                    objInNonPayment.Items(intItems).DutiableUOM = nod5.Attributes(0).Value
                                                                                End If


                                                                            ' AlcoholPercent is parsed as Double and, unlike the
                                                                            ' other quantities in this group, reads no unit
                                                                            ' attribute.
                                                                            Case "AlcoholPercent"
                                                                                objInNonPayment.Items(intItems).AlcoholPercentQuantity = Convert.ToDouble(nod5.InnerText.Trim())

                                                                        End Select
                                                                    End If
                                                                Next

                                                            Case "OriginCountry"
                                                                objInNonPayment.Items(intItems).CountryOrigin = nod4.InnerText.Trim()

                                                            Case "TransactionValue"
                                                                ' This loop has no #text guard; text children match
                                                                ' no Case and are skipped.
                                                                For Each nod5 As Xml.XmlNode In nod4ChildNodes
                                                                    nod5ChildNodes = nod5.ChildNodes
                                                                    strErrorField = nod5.Name

                                                                    Select Case nod5.Name
                                                                        ' ItemCIFFOBValue and LastSellingPriceValue are
                                                                        ' plain numbers directly under TransactionValue. The
                                                                        ' unit price nests an Amount and an ExchangeRate one
                                                                        ' level deeper.
                                                                        Case "ItemCIFFOBValue"
                                                                            objInNonPayment.Items(intItems).CIFFOBAmount = Convert.ToDouble(nod5.InnerText.Trim())
                                                                        Case "LastSellingPriceValue"
                                                                            objInNonPayment.Items(intItems).LastSellingPriceAmount = Convert.ToDouble(nod5.InnerText.Trim())
                                                                        Case "UnitPriceValue"
                                                                            For Each nod6 As Xml.XmlNode In nod5ChildNodes
                                                                                strErrorField = nod6.Name

                                                                                If nod6.Name <> "#text" Then
                                                                                    Select Case nod6.Name
                                                                                        Case "Amount"
                                                                                            objInNonPayment.Items(intItems).UnitPriceAmount = Convert.ToDouble(nod6.InnerText.Trim())

                                                                                            ' The currency must be the first attribute of
                                                                                            ' Amount, following the same first-attribute rule as
                                                                                            ' the unit codes.
                                                                                            If nod6.Attributes.Count > 0 AndAlso nod6.Attributes(0).Name = "currencyID" Then
                                                                                                objInNonPayment.Items(intItems).UnitPriceCurrencyCode = nod6.Attributes(0).Value
                                                                                            End If

                                                                                        Case "ExchangeRate"
                                                                                            objInNonPayment.Items(intItems).UnitPriceExchangeRate = Convert.ToDouble(nod6.InnerText.Trim())
                                                                                    End Select
                                                                                End If
                                                                            Next
                                                                    End Select
                                                                Next

                                                            ' The optional charge reads Amount and ExchangeRate
                                                            ' directly and has no ChargePercent, unlike the
                                                            ' invoice-level charges.
                                                            Case "OptionalItemCharge"
                                                                For Each nod5 As Xml.XmlNode In nod4ChildNodes
                                                                    nod6ChildNodes = nod5.ChildNodes
                                                                    strErrorField = nod5.Name

                                                                    If nod5.Name <> "#text" Then
                                                                        Select Case nod5.Name
                                                                            Case "Amount"
                                                                                objInNonPayment.Items(intItems).OptionalItemChargeAmount = Convert.ToDouble(nod5.InnerText.Trim())

                                                                                ' The currency must be the first attribute of
                                                                                ' Amount, following the same first-attribute rule.
                                                                                If nod5.Attributes.Count > 0 AndAlso nod5.Attributes(0).Name = "currencyID" Then
                                                                                    objInNonPayment.Items(intItems).OptionalItemChargeCurrencyCode = nod5.Attributes(0).Value
                                                                                End If
                                                                            Case "ExchangeRate"
                                                                                objInNonPayment.Items(intItems).OptionalItemChargeExchangeRate = Convert.ToDouble(nod5.InnerText.Trim())
                                                                        End Select
                                                                    End If
                                                                Next

                                                            Case "CASCProduct"
                                                                ' Up to five CASC products are kept per item,
                                                                ' numbered 1 to 5 by intIndex, which is cleared
                                                                ' after each item. Later ones are skipped without
                                                                ' error.
                                                                If intIndex < 5 Then
                                                                    ' The product is built locally and added at the end.
                                                                    ' A product that fails to parse part way through
                                                                    ' leaves nothing in ItemCASCProducts, unlike the
                                                                    ' item itself, which is already in Items.
                                                                    Dim objCASCProduct As New TradEPermit.UC.ItemCASCProduct
                                                                    objCASCProduct.JobNumber = strJobNumber
                                                                    objCASCProduct.CRNumber = strCRNumber
                                                                    objCASCProduct.UserID = strUserID
                                                                    ' Example: for the third kept item, intItems is 2,
                                                                    ' so every CASC row of that item carries ItemNumber
                                                                    ' 3.
                                                                    objCASCProduct.ItemNumber = intItems + 1
                                                                    objCASCProduct.SequenceNumber = intIndex + 1

                                                                    For Each nod5 As Xml.XmlNode In nod4ChildNodes
                                                                        nod5ChildNodes = nod5.ChildNodes
                                                                        strErrorField = nod5.Name

                                                                        If nod5.Name <> "#text" Then
                                                                            Select Case nod5.Name
                                                                                Case "CASCProductCode"
                                                                                    objCASCProduct.CASCProductCode = nod5.InnerText.Trim()
                                                                                ' The quantity is parsed as Double, so decimals are
                                                                                ' accepted, and an empty element raises
                                                                                ' FormatException.
                                                                                Case "CASCProductQuantity"
                                                                                    objCASCProduct.CASCProductQuantity = Convert.ToDouble(nod5.InnerText.Trim())

                                                                                    ' The unit code must be the first attribute, as for
                                                                                    ' the item quantities.
                                                                                    If nod5.Attributes.Count > 0 AndAlso nod5.Attributes(0).Name = "unitCode" Then
                                                                                        objCASCProduct.CASCProductUOM = nod5.Attributes(0).Value
                                                                                    End If

                                                                                Case "AdditionalCASCIdentification"
                                                                                    ' Up to 50 additional identifications are kept per
                                                                                    ' CASC product. The counter is cleared after each
                                                                                    ' product, so numbering restarts at 1 for the next
                                                                                    ' one.
                                                                                    If intItemCASCProductAdditional < 50 Then
                                                                                        objCASCProduct.ItemCASCProductAdditionals.Add(New TradEPermit.UC.ItemCASCProductAdditional)
                                                                                        objCASCProduct.ItemCASCProductAdditionals(intItemCASCProductAdditional).JobNumber = strJobNumber
                                                                                        objCASCProduct.ItemCASCProductAdditionals(intItemCASCProductAdditional).CRNumber = strCRNumber
                                                                                        objCASCProduct.ItemCASCProductAdditionals(intItemCASCProductAdditional).UserID = strUserID
                                                                                        objCASCProduct.ItemCASCProductAdditionals(intItemCASCProductAdditional).ItemNumber = intItems + 1
                                                                                        objCASCProduct.ItemCASCProductAdditionals(intItemCASCProductAdditional).SequenceNumber = intIndex + 1
                                                                                        ' Each additional carries the item number, its
                                                                                        ' product's sequence and its own 1-based number.
                                                                                        ' Example: the second additional of the first
                                                                                        ' product on item 3 carries 3, 1 and 2.
                                                                                        objCASCProduct.ItemCASCProductAdditionals(intItemCASCProductAdditional).AdditionalSequenceNumber = intItemCASCProductAdditional + 1

                                                                                        ' The product code is copied at the moment the
                                                                                        ' additional is created. A CASCProductCode that
                                                                                        ' appears later in the product element is not copied
                                                                                        ' back into earlier additionals.
                                                                                        objCASCProduct.ItemCASCProductAdditionals(intItemCASCProductAdditional).CASCProductCode = objCASCProduct.CASCProductCode.Trim()

                                                                                        ' Each of the three codes overwrites on repeat
                                                                                        ' within one AdditionalCASCIdentification. A code
                                                                                        ' that is absent stays unset on that additional.
                                                                                        For Each nod6 As Xml.XmlNode In nod5ChildNodes
                                                                                            nod6ChildNodes = nod6.ChildNodes
                                                                                            strErrorField = nod6.Name

                                                                                            If nod6.Name <> "#text" Then
                                                                                                Select Case nod6.Name
                                                                                                    Case "CASCCodeOne"
                                                                                                        objCASCProduct.ItemCASCProductAdditionals(intItemCASCProductAdditional).CASCCodeOne = nod6.InnerText.Trim()
                                                                                                    Case "CASCCodeTwo"
                                                                                                        objCASCProduct.ItemCASCProductAdditionals(intItemCASCProductAdditional).CASCCodeTwo = nod6.InnerText.Trim()
                                                                                                    Case "CASCCodeThree"
                                                                                                        objCASCProduct.ItemCASCProductAdditionals(intItemCASCProductAdditional).CASCCodeThree = nod6.InnerText.Trim()
                                                                                                End Select
                                                                                            End If
                                                                                        Next
                                                                                        ' The counter advances only after the additional is
                                                                                        ' filled. The next additional then takes the next
                                                                                        ' list position, and the EndUseDescription branch
                                                                                        ' reaches this one through the counter minus one.
                                                                                        intItemCASCProductAdditional = intItemCASCProductAdditional + 1
                                                                                    End If
                                                                                Case "EndUseDescription"
                                                                                    ' The end use goes to the additional identification read
                                                                                    ' just before it.
                                                                                    For Each nod6 As Xml.XmlNode In nod5ChildNodes
                                                                                        strErrorField = nod6.Name

                                                                                        ' An EndUseLine that arrives before any additional
                                                                                        ' has been kept is dropped, because the counter is
                                                                                        ' still 0. Only the first non-empty EndUseLine fills
                                                                                        ' EndUseDescription1; an empty line leaves it open
                                                                                        ' for the next one.
                                                                                        If nod6.Name.Equals("EndUseLine") AndAlso intItemCASCProductAdditional > 0 Then
                                                                                            If Len(objCASCProduct.ItemCASCProductAdditionals(intItemCASCProductAdditional - 1).EndUseDescription1) <= 0 Then
                                                                                                objCASCProduct.ItemCASCProductAdditionals(intItemCASCProductAdditional - 1).EndUseDescription1 = nod6.InnerText.Trim()
                                                                                            End If
                                                                                        End If
                                                                                    Next
                                                                            End Select
                                                                        End If
                                                                    Next

                                                                    intItemCASCProductAdditional = 0

                                                                    ' intIndex advances only for kept products, so the
                                                                    ' next product takes SequenceNumber intIndex + 1
                                                                    ' with no gap.
                                                                    intIndex = intIndex + 1

                                                                    ' The product is added to the item only after all
                                                                    ' its children have been read.
                                                                    objInNonPayment.Items(intItems).ItemCASCProducts.Add(objCASCProduct)
                                                                End If

                                                            Case "BrandName"
                                                                objInNonPayment.Items(intItems).BrandName = nod4.InnerText.Trim()

                                                            Case "ModelDescription"
                                                                objInNonPayment.Items(intItems).ModelDescription = nod4.InnerText.Trim()

                                                            Case "DangerousGoodsIndicator"
                                                                ' Only the text true sets the indicator to Y. False
                                                                ' or any other value leaves it as it was; it is
                                                                ' never set to N here.
                                                                If nod4.InnerText.Trim() = "true" Then
                                                                    objInNonPayment.Items(intItems).DangerousGoodsIndicator = "Y"
                                                                End If

                                                            ' Each of the four pack levels has its own quantity
                                                            ' and unit fields, and a repeated level overwrites
                                                            ' the earlier one.
                                                            Case "PackingDescription"
                                                                For Each nod5 As Xml.XmlNode In nod4ChildNodes
                                                                    strErrorField = nod5.Name

                                                                    If nod5.Name <> "#text" Then
                                                                        Select Case nod5.Name
                                                                            Case "OuterPackQuantity"
                                                                                ' Pack quantities are parsed as Int32, so a decimal
                                                                                ' such as 2.5 or an empty element raises
                                                                                ' FormatException. Each quantity's unit code must be
                                                                                ' its first attribute.
                                                                                objInNonPayment.Items(intItems).OuterPackQuantity = Convert.ToInt32(nod5.InnerText.Trim())

                                                                                If nod5.Attributes.Count > 0 AndAlso nod5.Attributes(0).Name = "unitCode" Then
                                                                                    objInNonPayment.Items(intItems).OuterPackUOM = nod5.Attributes(0).Value
                                                                                End If
                                                                            Case "InPackQuantity"
                                                                                objInNonPayment.Items(intItems).InPackQuantity = Convert.ToInt32(nod5.InnerText.Trim())

                                                                                If nod5.Attributes.Count > 0 AndAlso nod5.Attributes(0).Name = "unitCode" Then
                                                                                    objInNonPayment.Items(intItems).InPackUOM = nod5.Attributes(0).Value
                                                                                End If
                                                                            Case "InnerPackQuantity"
                                                                                objInNonPayment.Items(intItems).InnerPackQuantity = Convert.ToInt32(nod5.InnerText.Trim())

                                                                                If nod5.Attributes.Count > 0 AndAlso nod5.Attributes(0).Name = "unitCode" Then
                                                                                    objInNonPayment.Items(intItems).InnerPackUOM = nod5.Attributes(0).Value
                                                                                End If
                                                                            Case "InmostPackQuantity"
                                                                                objInNonPayment.Items(intItems).InmostPackQuantity = Convert.ToInt32(nod5.InnerText.Trim())

                                                                                If nod5.Attributes.Count > 0 AndAlso nod5.Attributes(0).Name = "unitCode" Then
                                                                                    objInNonPayment.Items(intItems).InmostPackUOM = nod5.Attributes(0).Value
                                                                                End If
                                                                        End Select
                                                                    End If
                                                                Next

                                                            Case "ShippingMarksInformation"
                                                                ' The cap counts ShippingMarksInformation elements,
                                                                ' not ShippingMarks children. Up to 31 such elements
                                                                ' are kept per item, indexes 0 to 30, and later ones
                                                                ' are skipped.
                                                                If intItemMarksAndNumbers < 31 Then
                                                                    For Each nod5 As Xml.XmlNode In nod4ChildNodes
                                                                        strErrorField = nod5.Name

                                                                        If nod5.Name <> "#text" Then
                                                                            Select Case nod5.Name
                                                                                Case "ShippingMarks"
                                                                                    objInNonPayment.Items(intItems).ItemMarksAndNumbers.Add(New TradEPermit.UC.ItemMarksAndNumbers)
                                                                                    objInNonPayment.Items(intItems).ItemMarksAndNumbers(intItemMarksAndNumbers).JobNumber = strJobNumber
                                                                                    objInNonPayment.Items(intItems).ItemMarksAndNumbers(intItemMarksAndNumbers).CRNumber = strCRNumber
                                                                                    objInNonPayment.Items(intItems).ItemMarksAndNumbers(intItemMarksAndNumbers).UserID = strUserID
                                                                                    objInNonPayment.Items(intItems).ItemMarksAndNumbers(intItemMarksAndNumbers).ItemNumber = intItems + 1
                                                                                    objInNonPayment.Items(intItems).ItemMarksAndNumbers(intItemMarksAndNumbers).SequenceNumber = intItemMarksAndNumbers + 1
                                                                                    objInNonPayment.Items(intItems).ItemMarksAndNumbers(intItemMarksAndNumbers).MarksAndNumbers = nod5.InnerText.Trim()
                                                                            End Select
                                                                        End If
                                                                    Next

                                                                    intItemMarksAndNumbers = intItemMarksAndNumbers + 1
                                                                End If

                                                            Case "LotIdentification"
                                                                ' This loop has no #text guard; text children match
                                                                ' no Case and are skipped.
                                                                For Each nod5 As Xml.XmlNode In nod4ChildNodes
                                                                    strErrorField = nod5.Name

                                                                    Select Case nod5.Name
                                                                        Case "CurrentLotNumber"
                                                                            objInNonPayment.Items(intItems).CurrentLotNumber = nod5.InnerText.Trim()
                                                                        Case "PreviousLotNumber"
                                                                            objInNonPayment.Items(intItems).PreviousLotNumber = nod5.InnerText.Trim()
                                                                        Case "Marking"
                                                                            objInNonPayment.Items(intItems).Marking = nod5.InnerText.Trim()
                                                                    End Select
                                                                Next

                                                            Case "InHAWBHUCRHBLNumber"
                                                                objInNonPayment.Items(intItems).InHAWBHUCRHBLNumber = nod4.InnerText.Trim()

                                                            Case "OutHAWBHUCRHBLNumber"
                                                                objInNonPayment.Items(intItems).OutHAWBHUCRHBLNumber = nod4.InnerText.Trim()

                                                            Case "ItemInvoiceNumber"
                                                                objInNonPayment.Items(intItems).ItemInvoiceNumber = nod4.InnerText.Trim()

                                                            Case "MotorVehicle"
                                                                For Each nod5 As Xml.XmlNode In nod4ChildNodes
                                                                    nod5ChildNodes = nod5.ChildNodes
                                                                    strErrorField = nod5.Name

                                                                    If nod5.Name <> "#text" Then
                                                                        Select Case nod5.Name
                                                                            Case "EngineCapacity"
                                                                                ' Engine capacity is parsed as Double, and its unit
                                                                                ' code must be the first attribute.
                                                                                objInNonPayment.Items(intItems).EngineCapacityValue = Convert.ToDouble(nod5.InnerText.Trim())

                                                                                If nod5.Attributes.Count > 0 AndAlso nod5.Attributes(0).Name = "unitCode" Then
                                                                                    objInNonPayment.Items(intItems).EngineCapacityCode = nod5.Attributes(0).Value
                                                                                End If

                                                                            Case "OriginalRegistrationDate"
                                                                                ' The registration date is read as yyyyMMdd from the
                                                                                ' first 8 characters; fewer raise
                                                                                ' ArgumentOutOfRangeException.
                                                                                objInNonPayment.Items(intItems).OriginalRegistrationDate = New DateTime(Convert.ToInt32(nod5.InnerText.Trim.Substring(0, 4)), Convert.ToInt32(nod5.InnerText.Trim.Substring(4, _
                                                                                    2)), Convert.ToInt32(nod5.InnerText.Trim.Substring(6, 2)))

                                                                        End Select
                                                                    End If
                                                                Next


                                                            ' Tariff children are grouped by tax. The
                                                            ' preferential code is stored as text, while
                                                            ' GoodsAndServicesTax, ExciseDuty, CustomsDuty and
                                                            ' OtherTax each fill their own rate, unit and amount
                                                            ' fields on the item.
                                                            Case "Tariff"
                                                                For Each nod5 As Xml.XmlNode In nod4ChildNodes
                                                                    nod5ChildNodes = nod5.ChildNodes
                                                                    strErrorField = nod5.Name

                                                                    If nod5.Name <> "#text" Then
                                                                        Select Case nod5.Name
                                                                            ' Element names are matched exactly as spelled here,
                                                                            ' including PerferentialCode.
                                                                            Case "PerferentialCode"
                                                                                objInNonPayment.Items(intItems).PreferentialCode = nod5.InnerText.Trim()
                                                                            Case "GoodsAndServicesTax"
                                                                                For Each nod6 As Xml.XmlNode In nod5ChildNodes
                                                                                    strErrorField = nod6.Name

                                                                                    If nod6.Name <> "#text" Then
                                                                                        Select Case nod6.Name
                                                                                            Case "GoodsAndServicesTaxPercent"
                                                                                                ' The GST percent is parsed as an integer, so 7
                                                                                                ' works but 7.5 raises FormatException. The GST
                                                                                                ' amount is parsed as Double.
                                                                                                objInNonPayment.Items(intItems).GoodsServicesTaxPercent = Convert.ToInt32(nod6.InnerText.Trim())
                                                                                            Case "GoodsAndServicesTaxAmount"
                                                                                                objInNonPayment.Items(intItems).GoodsServicesTaxAmount = Convert.ToDouble(nod6.InnerText.Trim())
                                                                                        End Select
                                                                                    End If
                                                                                Next
                                                                            Case "ExciseDuty"
                                                                                For Each nod6 As Xml.XmlNode In nod5ChildNodes
                                                                                    strErrorField = nod6.Name

                                                                                    If nod6.Name <> "#text" Then
                                                                                        Select Case nod6.Name
                                                                                            Case "DutyRate"
                                                                                                ' The rate and amount are parsed as Double. The rate
                                                                                                ' unit is kept as text with no check.
                                                                                                objInNonPayment.Items(intItems).ExciseDutyRateValue = Convert.ToDouble(nod6.InnerText.Trim())
                                                                                            Case "DutyRateUnit"
                                                                                                objInNonPayment.Items(intItems).ExciseDutyRateUOM = nod6.InnerText.Trim()
                                                                                            Case "DutyAmount"
                                                                                                objInNonPayment.Items(intItems).ExciseDutyRateAmount = Convert.ToDouble(nod6.InnerText.Trim())
                                                                                        End Select
                                                                                    End If
                                                                                Next
                                                                            ' CustomsDuty reads the same DutyRate, DutyRateUnit
                                                                            ' and DutyAmount children as ExciseDuty and stores
                                                                            ' them in the customs duty fields.
                                                                            Case "CustomsDuty"
                                                                                For Each nod6 As Xml.XmlNode In nod5ChildNodes
                                                                                    strErrorField = nod6.Name

                                                                                    If nod6.Name <> "#text" Then
                                                                                        Select Case nod6.Name
                                                                                            Case "DutyRate"
                                                                                                objInNonPayment.Items(intItems).CustomsDutyRateValue = Convert.ToDouble(nod6.InnerText.Trim())
                                                                                            Case "DutyRateUnit"
                                                                                                objInNonPayment.Items(intItems).CustomsDutyRateUOM = nod6.InnerText.Trim()
                                                                                            Case "DutyAmount"
                                                                                                objInNonPayment.Items(intItems).CustomsDutyRateAmount = Convert.ToDouble(nod6.InnerText.Trim())
                                                                                        End Select
                                                                                    End If
                                                                                Next
                                                                            ' OtherTax follows the same three-child layout and
                                                                            ' fills the other tax fields of the item.
                                                                            Case "OtherTax"
                                                                                For Each nod6 As Xml.XmlNode In nod5ChildNodes
                                                                                    strErrorField = nod6.Name

                                                                                    If nod6.Name <> "#text" Then
                                                                                        Select Case nod6.Name
                                                                                            Case "DutyRate"
                                                                                                objInNonPayment.Items(intItems).OtherTaxRateValue = Convert.ToDouble(nod6.InnerText.Trim())
                                                                                            Case "DutyRateUnit"
                                                                                                objInNonPayment.Items(intItems).OtherTaxRateUOM = nod6.InnerText.Trim()
                                                                                            Case "DutyAmount"
                                                                                                objInNonPayment.Items(intItems).OtherTaxAmount = Convert.ToDouble(nod6.InnerText.Trim())
                                                                                        End Select
                                                                                    End If
                                                                                Next
                                                                        End Select
                                                                    End If
                                                                Next
                                                        End Select
                                                    End If
                                                Next

                                                ' These per-item counters restart, so the next
                                                ' item's descriptions, CASC products, additionals
                                                ' and marks are numbered from 1 again.
                                                intIndex = 0
                                                intItemCASCProductAdditional = 0
                                                intItemMarksAndNumbers = 0
                                                intItemDescription = 0
                                                ' intItems advances only for kept items, which keeps
                                                ' it equal to the next list position.
                                                intItems = intItems + 1

                                            End If

                                        ' Summary values are single fields on one Summary object,
                                        ' so a second Summary element overwrites whatever the
                                        ' first one set.
                                        Case "Summary"
                                            For Each nod4 As Xml.XmlNode In nod3ChildNodes
                                                nod4ChildNodes = nod4.ChildNodes
                                                strErrorField = nod4.Name

                                                If nod4.Name <> "#text" Then
                                                    Select Case nod4.Name
                                                        Case "NumberOfItems"
                                                            ' Summary figures are copied as given. They are not
                                                            ' checked against, or computed from, the items read
                                                            ' above.
                                                            objInNonPayment.Summary.NumberOfItems = Convert.ToInt32(nod4.InnerText.Trim())

                                                        Case "TotalCIFFOBValue"
                                                            objInNonPayment.Summary.TotalCIFFOBAmount = Convert.ToDouble(nod4.InnerText.Trim())

                                                        Case "TotalOuterPack"
                                                            ' Total outer pack is parsed as Double, even though
                                                            ' the per-item pack quantities are parsed as
                                                            ' integers.
                                                            objInNonPayment.Summary.TotalOuterPackValue = Convert.ToDouble(nod4.InnerText.Trim())

                                                            ' The unit code must be the first attribute,
                                                            ' following the same rule as the item quantities.
                                                            If nod4.Attributes.Count > 0 AndAlso nod4.Attributes(0).Name = "unitCode" Then
                                                                objInNonPayment.Summary.TotalOuterPackUOM = nod4.Attributes(0).Value
                                                            End If

                                                        ' The gross weight is parsed as Double under the
                                                        ' current culture, and an empty element raises
                                                        ' FormatException before the unit is read.
                                                        Case "TotalGrossWeight"
                                                            objInNonPayment.Summary.TotalGrossWeightValue = Convert.ToDouble(nod4.InnerText.Trim())

                                                            ' The unit code must be the first attribute,
                                                            ' following the same rule as the item quantities.
                                                            If nod4.Attributes.Count > 0 AndAlso nod4.Attributes(0).Name = "unitCode" Then
                                                                objInNonPayment.Summary.TotalGrossWeightUOM = nod4.Attributes(0).Value
                                                            End If

                                                        ' The tax totals sit one level down, under
                                                        ' TotalTariff. Each is parsed as Double, and a
                                                        ' repeated total overwrites the earlier one.
                                                        Case "TotalTariff"
                                                            For Each nod5 As Xml.XmlNode In nod4ChildNodes
                                                                strErrorField = nod5.Name

                                                                If nod5.Name <> "#text" Then
                                                                    Select Case nod5.Name
                                                                        Case "TotalGoodsAndServicesTaxAmount"
                                                                            ' Each tax total is parsed as Double under the
                                                                            ' current culture.
                                                                            objInNonPayment.Summary.TotalGoodsServicesTaxAmount = Convert.ToDouble(nod5.InnerText.Trim())
                                                                        Case "TotalExciseDutyAmount"
                                                                            objInNonPayment.Summary.TotalExciseDutyAmount = Convert.ToDouble(nod5.InnerText.Trim())
                                                                        Case "TotalCustomsDutyAmount"
                                                                            objInNonPayment.Summary.TotalCustomsDutyAmount = Convert.ToDouble(nod5.InnerText.Trim())
                                                                        Case "TotalOtherTaxAmount"
                                                                            objInNonPayment.Summary.TotalOtherTaxAmount = Convert.ToDouble(nod5.InnerText.Trim())
                                                                        Case "TotalAmountPayable"
                                                                            objInNonPayment.Summary.TotalAmountPayable = Convert.ToDouble(nod5.InnerText.Trim())
                                                                    End Select
                                                                End If
                                                            Next
                                                    End Select
                                                End If
                                            Next
                                    End Select
                                End If
                            Next

                            ' Counters are cleared once the InNonPayment node has been read.
                            intIndex = 0
                            intItemHSCodes = 0
                    End Select
                    ' This runs after every named top-level node, including ones that match no
                    ' Case.
                    intIndex = 0
                    intItemHSCodes = 0

                End If
            Next

            ' These fixed values are written after parsing, so they replace anything the Header
            ' supplied. MessageType always ends as INPDEC. DeclarantID always ends as
            ' strRecipientID, even when no Header element was present.
            objInNonPayment.Header.MessageType = "INPDEC"
            objInNonPayment.Header.DeclarantID = strRecipientID
            ' The permit id is stored even when it is empty or Nothing. TaskID is set to API only
            ' when the id has content; otherwise TaskID keeps whatever value the object already
            ' carried.
            objInNonPayment.TradeNetMessage.ReceivedInterchangeNumber = strPermitId
            ' IsNullOrEmpty treats Nothing and an empty id alike. An id made only of spaces counts
            ' as content and sets TaskID.
            If Not String.IsNullOrEmpty(strPermitId) Then
                objInNonPayment.TradeNetMessage.TaskID = "API"
            End If
            ' This overwrites the CommonAccessReference value placed in TradeNetMessage during
            ' parsing.
            objInNonPayment.TradeNetMessage.MessageType = "INPDEC"
            objInNonPayment.TradeNetMessage.MessageStatus = "I"
            ' DateTime.Now gives local time, matching the DateTimeKind.Local used for
            ' SubmissionDatetime, and it is read before Save runs.
            objInNonPayment.TradeNetMessage.DateCreated = DateTime.Now
            objInNonPayment.TradeNetMessage.PermitPrintIndicator = False

            ' Save runs before the audit entry, and both sit inside the same Try. If Save raises,
            ' nothing is audited and the method returns False. If Save succeeds but the audit
            ' write then raises, the draft is already stored, yet the method still returns False
            ' and fills vstrErrorMessage. A caller that retries on False can therefore save the
            ' same draft twice.
            objInNonPayment.Save()

            ' A new Reports object is created for each save, and it is reached only when Save did
            ' not raise.
            Dim objReports As New CalnoRix.Reports.Reports()
            ' Example: job J1 is recorded as "Save Document References : J1/INPDEC" under the
            ' action "CreateDeclaration - New", keyed by CR number and user.
            objReports.Write_Audit_Trail(strCRNumber, strUserID, "CreateDeclaration - New", "Save Document References : " & strJobNumber & "/INPDEC")
            ' Setting the variable to Nothing only drops this local reference; it does not dispose
            ' or close the object.
            objReports = Nothing

            blnSuccess = True
        Catch ex As Exception
            ' Example message for job J1 failing on an invoice amount: "JobNumber:J1;
            ' Field:Amount; Error: " followed by the exception text. Because Field is the last
            ' node entered, a failure inside Save or the audit write reports the last node of the
            ' input rather than any property of the object.
            vstrErrorMessage = "JobNumber:" & strJobNumber & "; Field:" & strErrorField & "; Error: " & ex.Message
        End Try

        ' On success vstrErrorMessage is not touched, so it keeps whatever the caller passed in.
        ' Tell success from failure by the return value, not by the message.
        Return blnSuccess
    End Function
#End Region

End Class
