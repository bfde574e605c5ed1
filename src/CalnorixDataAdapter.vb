Imports TradEConnectDC
Imports System.Xml
Imports CalnoRix.Utilities

Partial Public Class CalnorixDataAdapter
    ''' <summary>
    ''' Fills objInPayment in place from the nodes in xmlBase2, then saves it and writes an
    ''' audit entry. Only top-level elements named InPayment are read, and element names that
    ''' match no Case are skipped. The result is True only when parsing, Save and the audit
    ''' write all finish. On any exception the function falls through to its default of False
    ''' and vstrErrorMessage describes the failure. The lists indexed by a counter
    ''' (HeaderCustomsProcedureCodes, CargoTransportEquipments, Transports, Invoices, Items) are
    ''' indexed from 0. They therefore have to be empty on entry: an entry already present would
    ''' be the one written instead of the one just added.
    ''' </summary>
    Private Function saveInPayment(ByRef objInPayment As TradEPermit.UC.InPayment, strPermitId As String, strUserID As String, strJobNumber As String, strCRNumber As String, strRecipientID As String, xmlBase2 As XmlNodeList, ByRef vstrErrorMessage As String) As Boolean
        ' strNodeName is declared outside the Try so that the Catch can still read it. Every loop
        ' level writes it just before its own Select, so it always holds the name of the node
        ' visited last at any depth, not the section being worked on. If an exception comes before
        ' the first assignment, for example because xmlBase2 is Nothing and the For Each throws,
        ' the variable is still Nothing. The concatenation in the Catch then treats it as empty,
        ' which gives "Field:; Error: ...".
        Dim strNodeName As String
        ' i is the list index shared by three sections: the Header's procedure codes, Cargo's
        ' transport equipment and Transport's inward transports. Each of them adds an entry and
        ' then writes through list(i), so i has to equal the new entry's index at that moment.
        ' That holds only because i is 0 when each section starts and rises by one for each entry
        ' added. The resets after each section and after each top-level node keep that true.
        Dim i As Integer = 0
        ' j is the index of the current Item and also supplies every child record's ItemNumber (j
        ' + 1). It rises only for Items that pass the cap and is never reset inside this method.
        ' So if xmlBase2 holds more than one InPayment node, the 50-item cap counts Items across
        ' all of them, and the second node's first Item continues at the next index.
        Dim j As Integer = 0
        ' k indexes the CASC products of the current Item and runs from 0 to at most 4. It rises
        ' once for each kept CASCProduct element and goes back to 0 when the Item ends. Each
        ' Item's first CASC product is therefore written at ItemCASCProducts(0) with
        ' SequenceNumber 1.
        Dim k As Integer = 0
        ' m indexes the additional CASC identifications of the current CASC product and supplies
        ' their AdditionalSequenceNumber (m + 1). The EndUseDescription case also reads m - 1 to
        ' reach the identification just added. m must therefore keep its value between an
        ' AdditionalCASCIdentification and the EndUseDescription that follows it inside the same
        ' CASCProduct.
        Dim m As Integer = 0
        ' c indexes the shipping-mark entries of the current Item and supplies their
        ' SequenceNumber (c + 1). It is cleared when the Item ends, so each Item's marks are
        ' numbered from 1.
        Dim c As Integer = 0
        ' e is shared by two Header uses, and each use leaves it at 0 when it finishes. Any new
        ' use of e inside the Header loop has to do the same, or it would shift the indexes of the
        ' Remarks and procedure-code cases that run after it.
        Dim e As Integer = 0
        ' invoiceIndex is both the list index and the source of each invoice's SequenceNumber.
        ' Like j, it is never reset inside this method. The 20-invoice cap and the numbering
        ' therefore run across every InPayment node in xmlBase2 instead of restarting for each
        ' node.
        Dim invoiceIndex As Integer = 0
        ' l indexes the ItemDescriptions of the current Item. Each GoodsDescription element adds
        ' one entry and advances l, and the end of the Item resets it. Two GoodsDescription
        ' elements in one Item therefore give entries at indexes 0 and 1 with SequenceNumber 1 and
        ' 2.
        Dim l As Integer = 0
        ' h counts the SupportingDocumentReference entries kept so far and supplies their
        ' SequenceNumber (h + 1). It is never reset, so the cap of ten covers the whole of
        ' xmlBase2, not each InPayment node separately.
        Dim h As Integer = 0
        Dim p As Integer = 0
        ' f starts at 1, not 0. So the licence cap below admits four Licence elements (f = 1,
        ' 2, 3, 4), and their SequenceNumber values run 2, 3, 4, 5.
        Dim f As Integer = 1
        ' Parsing, the Save call and the audit write all share this one Try. Fields are written
        ' straight into the caller's objInPayment as each element is read. When an exception ends
        ' the parse, the caller still holds an object with every entry and value filled up to that
        ' point, because nothing here removes them.
        Try

            ' One variable serves every party case. Each case assigns a New Party before filling
            ' it and adds it to Parties at the end, so each list entry is a separate object.
            ' Filling the same object again without the New would change the party already added
            ' to the list as well.
            Dim objclsParty As TradEPermit.UC.Party
            ' Each top-level node is read in full before the next one. The counters that carry
            ' across sections are reset at the end of each pass.
            For Each xmlNode As XmlNode In xmlBase2
                ' xmlBase2 may hold more than one top-level node, and each InPayment among them is
                ' merged into the same objInPayment. Later nodes overwrite plain header fields and
                ' add more entries to the repeatable sections. The counters that are not reset on
                ' each pass (j, invoiceIndex, h, f) carry their caps and numbering from one node
                ' to the next. xmlNode2 holds the children of the current node and is used only
                ' when that node is an InPayment element.
                Dim xmlNode2 As XmlNodeList = xmlNode.ChildNodes
                ' A node whose Name is empty is passed over, but the resets at the bottom of the
                ' loop still run for it.
                If xmlNode.Name.Length > 0 Then
                    ' From here on, strNodeName is overwritten at every depth. After any inner
                    ' loop it no longer names the node it named before that loop. The Select
                    ' statements below match on the value written just above them, so the order of
                    ' assignment and Select must be kept.
                    strNodeName = xmlNode.Name
                    ' System.Xml exposes the whitespace and text between elements as nodes
                    ' named "#text". They carry no fields, so they are skipped here and at
                    ' every level below.
                    If strNodeName = "#text" Then
                    Else
                        ' Matching uses XmlNode.Name, which includes any namespace prefix. An
                        ' element written with a prefix, such as p:InPayment, therefore matches no
                        ' Case and is skipped, and the same holds for every name tested below. A
                        ' top-level node with any other name is ignored without error.
                        Select Case strNodeName
                            ' Only this case does any work at the top level. It writes into
                            ' objInPayment directly, with no separate object built first and
                            ' copied later.
                            Case "InPayment"
                                ' The sections under InPayment are dispatched by element name
                                ' and may come in any order. Repeatable sections (Licence,
                                ' SupportingDocumentReference, Invoice, Item) each add one
                                ' entry per element, up to their caps.
                                For Each xmlNodeInPayment As XmlNode In xmlNode2

                                    ' xmlNode3 holds the children of the current section. Licence
                                    ' reads the InnerText of the section element itself instead,
                                    ' while the other sections loop over xmlNode3.
                                    Dim xmlNode3 As XmlNodeList = xmlNodeInPayment.ChildNodes
                                    ' The section name comes from the element itself, so sections
                                    ' are recognised wherever they sit among the InPayment
                                    ' children. A section name that appears twice is processed
                                    ' twice.
                                    strNodeName = xmlNodeInPayment.Name
                                    If strNodeName = "#text" Then
                                    Else
                                        ' An InPayment child whose name matches none of these
                                        ' cases is skipped silently. A misspelled section name
                                        ' therefore loses that whole section without any error or
                                        ' message.
                                        Select Case strNodeName
                                            ' Header fields are written onto objInPayment.Header
                                            ' and its lists. A plain field that appears twice
                                            ' keeps the later value, because each case simply
                                            ' assigns.
                                            Case "Header"
                                                For Each xmlNodeHeader As XmlNode In xmlNode3
                                                    ' xmlNode4_7 holds the grandchildren read by the
                                                    ' UniqueReferenceNumber, Remarks and
                                                    ' CustomsProcedureCodeInformation cases. The other
                                                    ' header cases read the InnerText of the header
                                                    ' element itself.
                                                    Dim xmlNode4_7 As XmlNodeList = xmlNodeHeader.ChildNodes
                                                    strNodeName = xmlNodeHeader.Name
                                                    If strNodeName = "#text" Then
                                                    Else
                                                        ' This runs for each header element, so DeclarantID
                                                        ' holds strRecipientID before any header field below
                                                        ' is read, and it is assigned the same value again
                                                        ' after parsing.
                                                        objInPayment.Header.DeclarantID = strRecipientID
                                                        Select Case strNodeName
                                                            Case "MessageReference"
                                                                ' InnerText includes the text of any child elements,
                                                                ' so a MessageReference with nested elements is
                                                                ' stored as their texts joined together. Trim
                                                                ' removes only the surrounding whitespace.
                                                                objInPayment.Header.MessageReference = xmlNodeHeader.InnerText.Trim()
                                                            Case "UniqueReferenceNumber"
                                                                ' UniqueReferenceNumber is a group element. Its ID,
                                                                ' Date and SequenceNumeric children fill three
                                                                ' separate Header fields, and any other child is
                                                                ' ignored.
                                                                For Each xmlNodeUnique As XmlNode In xmlNode4_7

                                                                    strNodeName = xmlNodeUnique.Name
                                                                    If strNodeName = "#text" Then
                                                                    Else
                                                                        Select Case strNodeName
                                                                            Case "ID"
                                                                                ' The ID is stored as trimmed text with no length or
                                                                                ' format check. A repeated ID keeps the later one.
                                                                                objInPayment.Header.UCRID = xmlNodeUnique.InnerText.Trim()
                                                                            Case "Date"
                                                                                ' The UCR date is stored as the raw text, unlike
                                                                                ' SubmissionDatetime and the other dates, which are
                                                                                ' parsed. Any format is accepted here without error.
                                                                                objInPayment.Header.UCRDate = xmlNodeUnique.InnerText.Trim()
                                                                            Case "SequenceNumeric"
                                                                                ' The sequence is stored as text, and no numeric
                                                                                ' check is made. Leading zeros and non-digit
                                                                                ' characters are kept exactly as sent.
                                                                                objInPayment.Header.UCRSequence = xmlNodeUnique.InnerText.Trim()
                                                                        End Select
                                                                    End If
                                                                Next
                                                            Case "IssuingAuthorityID"
                                                                ' DeclarantID is assigned from strRecipientID before
                                                                ' this Select runs for every header element. So this
                                                                ' test passes only when strRecipientID is empty or
                                                                ' Nothing, since Len returns 0 for both. In every
                                                                ' other case IssuingAuthorityID is never taken from
                                                                ' the XML.
                                                                If Len(objInPayment.Header.DeclarantID) <= 0 Then
                                                                    objInPayment.Header.IssuingAuthorityID = xmlNodeHeader.InnerText.Trim()
                                                                End If
                                                            Case "CommonAccessReference"
                                                                ' Both MessageType fields take the
                                                                ' CommonAccessReference text, but both are
                                                                ' overwritten with "IPTDEC" once parsing ends. The
                                                                ' value read here therefore lasts only for the rest
                                                                ' of the parse.
                                                                objInPayment.TradeNetMessage.MessageType = xmlNodeHeader.InnerText.Trim()
                                                                objInPayment.Header.MessageType = xmlNodeHeader.InnerText.Trim()
                                                            Case "DeclarationType"
                                                                ' The type is stored as trimmed text with no check
                                                                ' against a list of codes. A repeated
                                                                ' DeclarationType keeps the later value.
                                                                objInPayment.Header.DeclarationType = xmlNodeHeader.InnerText.Trim()
                                                            Case "ApplicationType"
                                                                ' ApplicationType is kept only when DeclarationType
                                                                ' is still empty at this point. That depends on
                                                                ' element order: if DeclarationType comes first,
                                                                ' ApplicationType is ignored.
                                                                If Len(objInPayment.Header.DeclarationType) <= 0 Then
                                                                    objInPayment.Header.ApplicationType = xmlNodeHeader.InnerText.Trim()
                                                                End If
                                                            Case "DeclarationIndicator"
                                                                ' Convert.ToBoolean accepts "true" or "false" in any
                                                                ' letter case, with surrounding spaces. "1", "0",
                                                                ' "Y" or empty text throw a FormatException, and the
                                                                ' declaration is rejected.
                                                                objInPayment.Header.DeclarationIndicator = Convert.ToBoolean(xmlNodeHeader.InnerText.Trim())
                                                            Case "PreviousPermitNumber"
                                                                ' The previous permit number is stored as text only.
                                                                ' Nothing here looks it up or checks its format.
                                                                objInPayment.Header.PreviousPermitNumber = xmlNodeHeader.InnerText.Trim()
                                                            Case "Remarks"
                                                                ' Only FreeText children become remarks, and each
                                                                ' gets the next SequenceNumber (1, 2, 3, ...) within
                                                                ' this Remarks element. Text nodes and other
                                                                ' children are ignored.
                                                                For Each xmlNodeRemark As XmlNode In xmlNode4_7
                                                                    strNodeName = xmlNodeRemark.Name
                                                                    If strNodeName = "FreeText" Then

                                                                        ' Unlike the procedure code, invoice and item lists,
                                                                        ' remarks are reached through Count - 1. Each write
                                                                        ' therefore goes to the entry just added, even when
                                                                        ' HeaderRemarks already held entries on entry.
                                                                        objInPayment.HeaderRemarks.Add(New TradEPermit.UC.HeaderRemarks())
                                                                        objInPayment.HeaderRemarks(objInPayment.HeaderRemarks.Count - 1).JobNumber = strJobNumber
                                                                        objInPayment.HeaderRemarks(objInPayment.HeaderRemarks.Count - 1).CRNumber = strCRNumber
                                                                        objInPayment.HeaderRemarks(objInPayment.HeaderRemarks.Count - 1).UserID = strUserID
                                                                        objInPayment.HeaderRemarks(objInPayment.HeaderRemarks.Count - 1).Remarks = xmlNodeRemark.InnerText.Trim()
                                                                        ' Because e restarts for each Remarks element, two
                                                                        ' Remarks elements with two FreeText children each
                                                                        ' give remarks numbered 1, 2, 1, 2 in the same
                                                                        ' HeaderRemarks list.
                                                                        objInPayment.HeaderRemarks(objInPayment.HeaderRemarks.Count - 1).SequenceNumber = (e + 1)
                                                                        e = e + 1
                                                                    End If
                                                                Next
                                                                ' e goes back to 0 so that a later Remarks element
                                                                ' restarts its numbering at 1. The processing-code
                                                                ' numbering also uses e, so it starts from 0 after a
                                                                ' Remarks element.
                                                                e = 0
                                                            Case "AdditionalRecipientID"
                                                                ' Up to three AdditionalRecipientID elements fill
                                                                ' the three slots in document order. A fourth finds
                                                                ' every slot set and is dropped without error.
                                                                If Len(objInPayment.Header.AdditionalRecipientID1) <= 0 Then
                                                                    ' The slots are tested by Len, which returns 0 for
                                                                    ' Nothing and for an empty string. An
                                                                    ' AdditionalRecipientID whose trimmed text is empty
                                                                    ' therefore leaves its slot free, and the next
                                                                    ' element can fill it.
                                                                    objInPayment.Header.AdditionalRecipientID1 = xmlNodeHeader.InnerText.Trim()
                                                                ElseIf Len(objInPayment.Header.AdditionalRecipientID2) <= 0 Then
                                                                    objInPayment.Header.AdditionalRecipientID2 = xmlNodeHeader.InnerText.Trim()
                                                                ElseIf Len(objInPayment.Header.AdditionalRecipientID3) <= 0 Then
                                                                    objInPayment.Header.AdditionalRecipientID3 = xmlNodeHeader.InnerText.Trim()
                                                                End If
                                                            Case "BankerGuaranteeCode"
                                                                ' The code is stored as trimmed text, and a repeated
                                                                ' element keeps the later value.
                                                                objInPayment.Header.BankerGuaranteeCode = xmlNodeHeader.InnerText.Trim()
                                                            Case "CustomsProcedureCodeInformation"
                                                                ' One procedure code entry is added per
                                                                ' CustomsProcedureCodeInformation element, at index
                                                                ' i. Its SequenceNumber is i + 1, so codes are
                                                                ' numbered 1, 2, 3 in document order within the
                                                                ' Header.
                                                                objInPayment.HeaderCustomsProcedureCodes.Add(New TradEPermit.UC.HeaderCustomsProcedureCode())
                                                                ' This loop walks the children of one
                                                                ' CustomsProcedureCodeInformation element. The new
                                                                ' entry receives its job, CR, user and sequence
                                                                ' fields only inside the loop, once for each
                                                                ' non-text child. An element with no child elements
                                                                ' therefore adds an entry whose fields are all left
                                                                ' unset.
                                                                For Each xmlNodeCPCInf As XmlNode In xmlNode4_7
                                                                    strNodeName = xmlNodeCPCInf.Name
                                                                    If strNodeName = "#text" Then
                                                                    Else
                                                                        objInPayment.HeaderCustomsProcedureCodes(i).JobNumber = strJobNumber
                                                                        objInPayment.HeaderCustomsProcedureCodes(i).CRNumber = strCRNumber
                                                                        objInPayment.HeaderCustomsProcedureCodes(i).UserID = strUserID
                                                                        ' SequenceNumber is written again for every child,
                                                                        ' but its value does not change within the loop,
                                                                        ' because i changes only after the loop. For the
                                                                        ' third CustomsProcedureCodeInformation in a Header,
                                                                        ' i is 2 and the entry gets SequenceNumber 3.
                                                                        objInPayment.HeaderCustomsProcedureCodes(i).SequenceNumber = (i + 1)
                                                                        Select Case strNodeName
                                                                            Case "CustomsProcedureCode"
                                                                                objInPayment.HeaderCustomsProcedureCodes(i).CustomsProcedureCode = xmlNodeCPCInf.InnerText.Trim()
                                                                            Case "CPCProcessingCode"
                                                                                ' Each CPCProcessingCode adds one processing-code
                                                                                ' entry under the current procedure code, and e has
                                                                                ' to equal the new entry's index. e is 0 when the
                                                                                ' enclosing element starts, so the first processing
                                                                                ' code lands at index 0 of the list just created for
                                                                                ' it.
                                                                                objInPayment.HeaderCustomsProcedureCodes(i).HeaderCustomsProcessingCodes.Add(New TradEPermit.UC.HeaderCustomsProcessingCode())
                                                                                objInPayment.HeaderCustomsProcedureCodes(i).HeaderCustomsProcessingCodes(e).JobNumber = strJobNumber
                                                                                objInPayment.HeaderCustomsProcedureCodes(i).HeaderCustomsProcessingCodes(e).CRNumber = strCRNumber
                                                                                objInPayment.HeaderCustomsProcedureCodes(i).HeaderCustomsProcessingCodes(e).UserID = strUserID
                                                                                ' Each processing code carries its parent's
                                                                                ' SequenceNumber plus its own
                                                                                ' AdditionalSequenceNumber of e + 1. e counts
                                                                                ' the processing codes of this procedure code.
                                                                                objInPayment.HeaderCustomsProcedureCodes(i).HeaderCustomsProcessingCodes(e).SequenceNumber = objInPayment.HeaderCustomsProcedureCodes(i).SequenceNumber
                                                                                ' For example, a second procedure code with two
                                                                                ' CPCProcessingCode children gives processing codes
                                                                                ' with SequenceNumber 2 and AdditionalSequenceNumber
                                                                                ' 1 and 2.
                                                                                objInPayment.HeaderCustomsProcedureCodes(i).HeaderCustomsProcessingCodes(e).AdditionalSequenceNumber = e + 1
                                                                                ' Iterating an XmlNode directly walks its child
                                                                                ' nodes, the same nodes its ChildNodes list holds.
                                                                                ' The three processing codes are independent fields,
                                                                                ' so any of them may be missing and then stays
                                                                                ' unset.
                                                                                For Each xmlNodeCPC As XmlNode In xmlNodeCPCInf
                                                                                    strNodeName = xmlNodeCPC.Name
                                                                                    If strNodeName = "#text" Then
                                                                                    Else
                                                                                        Select Case strNodeName
                                                                                            Case "ProcessingCodeOne"
                                                                                                objInPayment.HeaderCustomsProcedureCodes(i).HeaderCustomsProcessingCodes(e).ProcessingCodeOne = xmlNodeCPC.InnerText.Trim()
                                                                                            Case "ProcessingCodeTwo"
                                                                                                objInPayment.HeaderCustomsProcedureCodes(i).HeaderCustomsProcessingCodes(e).ProcessingCodeTwo = xmlNodeCPC.InnerText.Trim()
                                                                                            Case "ProcessingCodeThree"
                                                                                                objInPayment.HeaderCustomsProcedureCodes(i).HeaderCustomsProcessingCodes(e).ProcessingCodeThree = xmlNodeCPC.InnerText.Trim()
                                                                                        End Select
                                                                                    End If
                                                                                Next
                                                                                ' e rises once for each CPCProcessingCode element,
                                                                                ' so it counts processing codes, not their child
                                                                                ' elements.
                                                                                e = e + 1
                                                                        End Select
                                                                    End If
                                                                Next
                                                                ' i counts the procedure code elements in this
                                                                ' Header and is set back to 0 when the Header loop
                                                                ' ends.
                                                                i = i + 1
                                                                ' Resetting e restarts processing-code indexing at 0
                                                                ' for the next CustomsProcedureCodeInformation
                                                                ' element, whose own processing-code list starts
                                                                ' empty.
                                                                e = 0
                                                            Case "SubmissionDatetime"
                                                                ' The text must start with 14 digits in the form
                                                                ' yyyyMMddHHmmss, and any characters after the 14th
                                                                ' are ignored. Shorter text makes Substring throw.
                                                                ' Non-digits throw a FormatException, and an
                                                                ' impossible month, day or hour makes the Date
                                                                ' constructor throw. The result is marked as local
                                                                ' time.
                                                                objInPayment.Header.SubmissionDatetime = New Date(Convert.ToInt32(xmlNodeHeader.InnerText.Trim().Substring(0, 4)), Convert.ToInt32(xmlNodeHeader.InnerText.Trim().Substring(4, 2)), Convert.ToInt32(xmlNodeHeader.InnerText.Trim().Substring(6, 2)), Convert.ToInt32(xmlNodeHeader.InnerText.Trim().Substring(8, 2)), Convert.ToInt32(xmlNodeHeader.InnerText.Trim().Substring(10, 2)), Convert.ToInt32(xmlNodeHeader.InnerText.Trim().Substring(12, 2)), DateTimeKind.Local)
                                                        End Select
                                                    End If
                                                Next
                                                ' The Header counters are reset so that the Cargo
                                                ' and Transport sections, which reuse i, start from
                                                ' index 0.
                                                e = 0
                                                i = 0
                                            ' Cargo writes its scalar fields into the single
                                            ' objInPayment.Cargo object and adds to
                                            ' CargoTransportEquipments once for each
                                            ' TransportEquipment. A scalar field that appears
                                            ' twice keeps the later value.
                                            Case "Cargo"
                                                For Each xmlNodeCargo As XmlNode In xmlNode3
                                                    ' xmlNode4_8 holds the grandchildren read by the
                                                    ' three location groups and by TransportEquipment.
                                                    Dim xmlNode4_8 As XmlNodeList = xmlNodeCargo.ChildNodes
                                                    strNodeName = xmlNodeCargo.Name
                                                    If strNodeName = "#text" Then
                                                    Else
                                                        Select Case strNodeName
                                                            Case "CargoPackingType"
                                                                ' The packing type is stored as trimmed text with no
                                                                ' check against a code list.
                                                                objInPayment.Cargo.CargoPackingType = xmlNodeCargo.InnerText.Trim()
                                                            ' ReleaseLocation, ReceiptLocation and
                                                            ' StorageLocation share one shape, a LocationCode
                                                            ' with an optional LocationName, and each has its
                                                            ' own loop and loop variable. Their values go to
                                                            ' separate Cargo fields, so the three groups may
                                                            ' come in any order.
                                                            Case "ReleaseLocation"
                                                                For Each xmlNodeRelLoc As XmlNode In xmlNode4_8
                                                                    strNodeName = xmlNodeRelLoc.Name
                                                                    If strNodeName = "#text" Then
                                                                    Else
                                                                        Select Case strNodeName
                                                                            Case "LocationCode"
                                                                                ' Within one location group, a repeated LocationCode
                                                                                ' or LocationName keeps the later value.
                                                                                objInPayment.Cargo.ReleaseLocationCode = xmlNodeRelLoc.InnerText.Trim()
                                                                            Case "LocationName"
                                                                                objInPayment.Cargo.ReleaseLocationNameAddress = xmlNodeRelLoc.InnerText.Trim()
                                                                        End Select
                                                                    End If
                                                                Next
                                                            Case "ReceiptLocation"
                                                                For Each xmlNodeRelLoc As XmlNode In xmlNode4_8
                                                                    strNodeName = xmlNodeRelLoc.Name
                                                                    If strNodeName = "#text" Then
                                                                    Else
                                                                        Select Case strNodeName
                                                                            Case "LocationCode"
                                                                                ' The receipt location has its own pair of Cargo
                                                                                ' fields, so reading it leaves the release location
                                                                                ' values unchanged.
                                                                                objInPayment.Cargo.ReceiptLocationCode = xmlNodeRelLoc.InnerText.Trim()
                                                                            Case "LocationName"
                                                                                objInPayment.Cargo.ReceiptLocationNameAddress = xmlNodeRelLoc.InnerText.Trim()
                                                                        End Select
                                                                    End If
                                                                Next
                                                            ' StorageLocation keeps only LocationCode. A
                                                            ' LocationName child here matches no Case and is
                                                            ' dropped.
                                                            Case "StorageLocation"
                                                                For Each xmlNodeRelLoc As XmlNode In xmlNode4_8
                                                                    strNodeName = xmlNodeRelLoc.Name
                                                                    If strNodeName = "#text" Then
                                                                    Else
                                                                        Select Case strNodeName
                                                                            Case "LocationCode"
                                                                                objInPayment.Cargo.StorageLocationCode = xmlNodeRelLoc.InnerText.Trim()
                                                                        End Select
                                                                    End If
                                                                Next
                                                            Case "TransportEquipment"
                                                                ' An entry is added for every TransportEquipment
                                                                ' element, whatever the value of i. The cap below
                                                                ' only decides whether its fields are filled.
                                                                objInPayment.CargoTransportEquipments.Add(New TradEPermit.UC.CargoTransportEquipment())


                                                                ' Each child element of TransportEquipment fills one
                                                                ' field of the entry at index i. i does not change
                                                                ' inside this loop, so every child of one element
                                                                ' lands in the same entry.
                                                                For Each xmlNodeTransEql As XmlNode In xmlNode4_8
                                                                    ' xmlNode5 holds the children read by the
                                                                    ' TransportEquipmentSeal case.
                                                                    Dim xmlNode5 As XmlNodeList = xmlNodeTransEql.ChildNodes
                                                                    strNodeName = xmlNodeTransEql.Name
                                                                    If strNodeName = "#text" Then
                                                                    Else

                                                                        ' Fields are filled only while i is below 99, that
                                                                        ' is for the first 99 TransportEquipment elements (i
                                                                        ' = 0 to 98) in this Cargo section.
                                                                        If i < 99 Then
                                                                            ' Job, CR and user are set for every child element,
                                                                            ' not once per equipment. An equipment element with
                                                                            ' no child elements therefore adds an entry with
                                                                            ' these fields unset.
                                                                            objInPayment.CargoTransportEquipments(i).JobNumber = strJobNumber
                                                                            objInPayment.CargoTransportEquipments(i).CRNumber = strCRNumber
                                                                            objInPayment.CargoTransportEquipments(i).UserID = strUserID
                                                                            Select Case strNodeName
                                                                                Case "SequenceNumeric"
                                                                                    ' SequenceNumber is taken from the XML as an Int32,
                                                                                    ' so empty or non-integer text throws and ends the
                                                                                    ' parse.
                                                                                    objInPayment.CargoTransportEquipments(i).SequenceNumber = Convert.ToInt32(xmlNodeTransEql.InnerText.Trim())
                                                                                Case "EquipmentID"
                                                                                    ' The equipment ID is stored as trimmed text. A
                                                                                    ' repeated EquipmentID keeps the later one.
                                                                                    objInPayment.CargoTransportEquipments(i).EquipmentID = xmlNodeTransEql.InnerText.Trim()
                                                                                ' The three size fields are cleared before being
                                                                                ' filled from the text. Mid returns only the
                                                                                ' characters that exist, so a two-character value
                                                                                ' such as "AB" gives TypeCode "AB" and an empty
                                                                                ' SizeCode, with no error.
                                                                                Case "SizeTypeCode"
                                                                                    objInPayment.CargoTransportEquipments(i).SizeTypeCode = String.Empty
                                                                                    objInPayment.CargoTransportEquipments(i).SizeCode = String.Empty
                                                                                    objInPayment.CargoTransportEquipments(i).TypeCode = String.Empty
                                                                                    ' TypeCode takes characters 1 to 3 and SizeCode
                                                                                    ' takes up to five characters from position 4, while
                                                                                    ' SizeTypeCode keeps the whole text. For example,
                                                                                    ' "ABCDEFG" gives TypeCode "ABC" and SizeCode
                                                                                    ' "DEFG". Text shorter than 4 characters leaves
                                                                                    ' SizeCode empty without an error.
                                                                                    objInPayment.CargoTransportEquipments(i).TypeCode = Mid(xmlNodeTransEql.InnerText.Trim(), 1, 3)
                                                                                    ' SizeCode covers positions 4 to 8 only. In a
                                                                                    ' ten-character value, characters 9 and 10 appear
                                                                                    ' only in SizeTypeCode.
                                                                                    objInPayment.CargoTransportEquipments(i).SizeCode = Mid(xmlNodeTransEql.InnerText.Trim(), 4, 5)
                                                                                    objInPayment.CargoTransportEquipments(i).SizeTypeCode = xmlNodeTransEql.InnerText.Trim()
                                                                                Case "EquipmentWeightMeasureNumeric"
                                                                                    ' The weight is parsed as an Int32, so text with a
                                                                                    ' decimal point such as "12.5" throws instead of
                                                                                    ' rounding.
                                                                                    objInPayment.CargoTransportEquipments(i).EquipmentWeightMeasureNumeric = Convert.ToInt32(xmlNodeTransEql.InnerText.Trim())
                                                                                ' Each SealID child overwrites
                                                                                ' TransportEquipmentSealID, so only the last seal of
                                                                                ' an equipment is kept.
                                                                                Case "TransportEquipmentSeal"
                                                                                    For Each xmlNodeTransEqlSeal As XmlNode In xmlNode5
                                                                                        Dim xmlNode6 As XmlNodeList = xmlNodeTransEqlSeal.ChildNodes
                                                                                        strNodeName = xmlNodeTransEqlSeal.Name
                                                                                        If strNodeName = "#text" Then
                                                                                        Else
                                                                                            Select Case strNodeName
                                                                                                Case "SealID"
                                                                                                    objInPayment.CargoTransportEquipments(i).TransportEquipmentSealID = xmlNodeTransEqlSeal.InnerText.Trim()
                                                                                            End Select
                                                                                        End If
                                                                                    Next
                                                                            End Select
                                                                        End If


                                                                    End If
                                                                Next
                                                                ' i advances once for each TransportEquipment
                                                                ' element, including those past the cap whose fields
                                                                ' stay empty. It therefore keeps matching the number
                                                                ' of entries added in this Cargo section.
                                                                i = i + 1
                                                            Case "SupplyIndicator"
                                                                ' Like DeclarationIndicator, only "true" or "false"
                                                                ' (any case) is accepted here. Other text throws.
                                                                objInPayment.Cargo.SupplyIndicator = Convert.ToBoolean(xmlNodeCargo.InnerText.Trim())
                                                            ' The three-argument Date constructor gives midnight
                                                            ' of that day with an unspecified kind, unlike
                                                            ' SubmissionDatetime, which is marked local.
                                                            Case "BlanketStartDate"
                                                                ' The text must start with eight digits in the form
                                                                ' yyyyMMdd, and any characters after the eighth are
                                                                ' ignored. Shorter text, non-digits or an impossible
                                                                ' date throw.
                                                                objInPayment.Cargo.ExhibitionTemporaryImportPeriodStart = New Date(Convert.ToInt32(xmlNodeCargo.InnerText.Trim().Substring(0, 4)), Convert.ToInt32(xmlNodeCargo.InnerText.Trim().Substring(4, 2)), Convert.ToInt32(xmlNodeCargo.InnerText.Trim().Substring(6, 2)))
                                                        End Select
                                                    End If
                                                Next
                                                ' Cargo leaves i at the number of TransportEquipment
                                                ' elements read, so it is reset before Transport
                                                ' uses i for its own list.
                                                i = 0
                                            ' Transport adds one entry for each InwardTransport
                                            ' child. The entry's fields come from the
                                            ' TransportMeans, ArrivalDate and LoadingPort elements
                                            ' under it, and any other child is ignored.
                                            Case "Transport"
                                                For Each xmlNodeTran As XmlNode In xmlNode3
                                                    Dim xmlNode4_9 As XmlNodeList = xmlNodeTran.ChildNodes
                                                    strNodeName = xmlNodeTran.Name
                                                    If strNodeName = "#text" Then
                                                    Else
                                                        ' Only InwardTransport elements create a Transport
                                                        ' entry, and any other element under Transport is
                                                        ' otherwise ignored.
                                                        If strNodeName = "InwardTransport" Then
                                                            ' The entry is added before any of its fields are
                                                            ' read. An InwardTransport element with no children
                                                            ' therefore still gives an entry carrying only the
                                                            ' fixed direction, job, CR, user and sequence
                                                            ' fields.
                                                            objInPayment.Transports.Add(New TradEPermit.UC.Transport())
                                                            ' Every transport read here is marked inbound. The
                                                            ' direction is never taken from the XML.
                                                            objInPayment.Transports(i).Direction = "IN"
                                                            objInPayment.Transports(i).JobNumber = strJobNumber
                                                            objInPayment.Transports(i).CRNumber = strCRNumber
                                                            objInPayment.Transports(i).UserID = strUserID
                                                            ' SequenceNumber follows document order (1, 2, 3)
                                                            ' and is not read from the XML.
                                                            objInPayment.Transports(i).SequenceNumber = (i + 1)
                                                            ' Every child of this InwardTransport writes to
                                                            ' Transports(i), because i changes only after this
                                                            ' loop ends.
                                                            For Each xmlNodeTran_Seq As XmlNode In xmlNode4_9
                                                                ' xmlNode5 holds the TransportMeans children read by
                                                                ' the case below.
                                                                Dim xmlNode5 As XmlNodeList = xmlNodeTran_Seq.ChildNodes
                                                                strNodeName = xmlNodeTran_Seq.Name
                                                                If strNodeName = "#text" Then
                                                                Else
                                                                    Select Case strNodeName
                                                                        ' TransportMeans holds two kinds of child: a
                                                                        ' TransportMode group with a mode, a conveyance
                                                                        ' reference and an identifier, and a
                                                                        ' MAWBOUCROBLNumber element that is read directly.
                                                                        Case "TransportMeans"

                                                                            For Each xmlNodeTranMeans As XmlNode In xmlNode5
                                                                                Dim xmlNode6 As XmlNodeList = xmlNodeTranMeans.ChildNodes
                                                                                strNodeName = xmlNodeTranMeans.Name
                                                                                ' No #text test is needed here: a text node's name
                                                                                ' matches no Case, so it falls through the Select
                                                                                ' unchanged.
                                                                                Select Case strNodeName
                                                                                    Case "TransportMode"
                                                                                        For Each xmlNodeTransMode As XmlNode In xmlNode6
                                                                                            Dim xmlNode7 As XmlNodeList = xmlNodeTransMode.ChildNodes
                                                                                            strNodeName = xmlNodeTransMode.Name
                                                                                            If strNodeName = "#text" Then
                                                                                            Else
                                                                                                Select Case strNodeName
                                                                                                    Case "ModeCode"
                                                                                                        ' The mode code is stored as trimmed text. A
                                                                                                        ' repeated ModeCode keeps the later value.
                                                                                                        objInPayment.Transports(i).TransportModeCode = xmlNodeTransMode.InnerText.Trim()
                                                                                                    Case "ConveyanceReferenceNumber"
                                                                                                        ' ConveyanceReferenceNumber goes to TransportID, and
                                                                                                        ' TransportIdentifier goes to VesselName. Because
                                                                                                        ' the element names differ from the field names, a
                                                                                                        ' search by field name does not lead to these lines.
                                                                                                        objInPayment.Transports(i).TransportID = xmlNodeTransMode.InnerText.Trim()
                                                                                                    Case "TransportIdentifier"
                                                                                                        objInPayment.Transports(i).VesselName = xmlNodeTransMode.InnerText.Trim()
                                                                                                        ' This writes the TransportMeans child's name,
                                                                                                        ' TransportMode, back into strNodeName. It does not
                                                                                                        ' change which Case runs, because the Select has
                                                                                                        ' already matched. The next iteration, or the
                                                                                                        ' enclosing loop, assigns strNodeName again before
                                                                                                        ' it is tested.
                                                                                                        strNodeName = xmlNodeTranMeans.Name
                                                                                                End Select
                                                                                            End If
                                                                                        Next
                                                                                    ' MAWBOUCROBLNumber is read as a direct child of
                                                                                    ' TransportMeans, not of TransportMode. Its
                                                                                    ' InnerText includes any nested text.
                                                                                    Case "MAWBOUCROBLNumber"
                                                                                        objInPayment.Transports(i).MAWBOUCROBLNumber = xmlNodeTranMeans.InnerText.Trim()
                                                                                End Select
                                                                            Next
                                                                        Case "ArrivalDate"
                                                                            ' The same yyyyMMdd rule applies as for the other
                                                                            ' dates: the first eight characters are used, and
                                                                            ' anything shorter or invalid throws.
                                                                            objInPayment.Transports(i).ArrivalDate = New Date(Convert.ToInt32(xmlNodeTran_Seq.InnerText.Trim().Substring(0, 4)), Convert.ToInt32(xmlNodeTran_Seq.InnerText.Trim().Substring(4, 2)), Convert.ToInt32(xmlNodeTran_Seq.InnerText.Trim().Substring(6, 2)))
                                                                        Case "LoadingPort"
                                                                            ' The loading port is stored as trimmed text, and a
                                                                            ' repeated LoadingPort keeps the later value.
                                                                            objInPayment.Transports(i).LoadingPort = xmlNodeTran_Seq.InnerText.Trim()
                                                                    End Select
                                                                End If
                                                            Next
                                                            ' i advances only after an InwardTransport, so
                                                            ' Transports(i) is the entry just added whatever
                                                            ' other elements come between, as long as the
                                                            ' Transports list was empty on entry.
                                                            i = i + 1
                                                        End If
                                                    End If
                                                Next
                                                ' The reset keeps a second Transport section from
                                                ' indexing past the entries it adds itself.
                                                i = 0
                                            ' Party adds one Party object for each recognised
                                            ' child, and a child with any other name is skipped.
                                            ' Parties are added in document order, and nothing
                                            ' limits how many parties of one kind are added.
                                            Case "Party"
                                                For Each xmlNodeParty As XmlNode In xmlNode3
                                                    Dim xmlNode4_10 As XmlNodeList = xmlNodeParty.ChildNodes

                                                    strNodeName = xmlNodeParty.Name
                                                    If strNodeName = "#text" Then
                                                    Else
                                                        Select Case strNodeName
                                                            Case "DeclarantParty"
                                                                ' The constructor argument is the job number, CR
                                                                ' number, user ID and party type code joined with no
                                                                ' separator. For example, J1, C1 and U1 give
                                                                ' "J1C1U1DT". A repeated DeclarantParty element adds
                                                                ' a second Party with the same key string.
                                                                objclsParty = New TradEPermit.UC.Party(strJobNumber & strCRNumber & strUserID & "DT")
                                                                ' The job, CR and user fields repeat the values
                                                                ' already joined into the constructor key, and Type
                                                                ' holds the same two-letter code that ends that key.
                                                                objclsParty.JobNumber = strJobNumber
                                                                objclsParty.CRNumber = strCRNumber
                                                                objclsParty.UserID = strUserID
                                                                objclsParty.Type = "DT"
                                                                ' DeclarantParty has a different layout from the
                                                                ' other parties. Its ID comes from
                                                                ' PersonInformation/CodeValue into ICNumber and its
                                                                ' name goes into Name1. The other parties use
                                                                ' PartyIdentification/ID for PartyCRNumber and
                                                                ' PartyName for PartyName1 and PartyName2.
                                                                For Each xmlNodeDT As XmlNode In xmlNode4_10
                                                                    Dim xmlNode4_11 As XmlNodeList = xmlNodeDT.ChildNodes
                                                                    strNodeName = xmlNodeDT.Name
                                                                    If strNodeName = "#text" Then
                                                                    Else
                                                                        Select Case strNodeName
                                                                            Case "PersonInformation"
                                                                                For Each xmlNodeDT_1 As XmlNode In xmlNode4_11

                                                                                    strNodeName = xmlNodeDT_1.Name
                                                                                    If strNodeName = "#text" Then
                                                                                    Else
                                                                                        Select Case strNodeName
                                                                                            Case "CodeValue"
                                                                                                ' The CodeValue text is stored as the party's
                                                                                                ' ICNumber without any format check.
                                                                                                objclsParty.ICNumber = xmlNodeDT_1.InnerText.Trim
                                                                                            Case "Name"
                                                                                                ' The first non-empty Name is kept. Empty names are
                                                                                                ' skipped, so a later non-empty Name can still fill
                                                                                                ' Name1, and later names never replace it.
                                                                                                If Len(objclsParty.Name1) <= 0 Then
                                                                                                    If Len(xmlNodeDT_1.InnerText.Trim) > 0 Then
                                                                                                        ' Name1 is stored without any length cut, unlike the
                                                                                                        ' 50- and 35-character limits used for PartyName1 in
                                                                                                        ' the other parties.
                                                                                                        objclsParty.Name1 = xmlNodeDT_1.InnerText.Trim
                                                                                                    End If
                                                                                                End If
                                                                                        End Select
                                                                                    End If
                                                                                Next
                                                                            ' Telephone is a direct child of DeclarantParty, not
                                                                            ' of PersonInformation. A repeated Telephone keeps
                                                                            ' the later value.
                                                                            Case "Telephone"
                                                                                objclsParty.TelephoneNumber = xmlNodeDT.InnerText.Trim
                                                                        End Select
                                                                    End If
                                                                Next
                                                                ' The party is added only after all its children
                                                                ' have been read. An exception part-way fails the
                                                                ' whole method, so no half-read party is ever saved.
                                                                objInPayment.Parties.Add(objclsParty)
                                                            ' DeclaringAgentParty, FreightForwarderParty and
                                                            ' InwardCarrierAgentParty share one layout. They
                                                            ' differ only in the two-letter code (AE, FW or CG)
                                                            ' used both in the constructor key and in Type.
                                                            Case "DeclaringAgentParty"
                                                                objclsParty = New TradEPermit.UC.Party(strJobNumber & strCRNumber & strUserID & "AE")
                                                                objclsParty.JobNumber = strJobNumber
                                                                objclsParty.CRNumber = strCRNumber
                                                                objclsParty.UserID = strUserID
                                                                objclsParty.Type = "AE"
                                                                For Each xmlNodeDA As XmlNode In xmlNode4_10
                                                                    Dim xmlNode4_12 As XmlNodeList = xmlNodeDA.ChildNodes
                                                                    strNodeName = xmlNodeDA.Name
                                                                    If strNodeName = "#text" Then
                                                                    Else
                                                                        Select Case strNodeName
                                                                            ' Only the ID child of PartyIdentification is read.
                                                                            ' If there are several, the last one wins.
                                                                            Case "PartyIdentification"
                                                                                For Each xmlNodeDA_1 As XmlNode In xmlNode4_12
                                                                                    Dim xmlNode4_13 As XmlNodeList = xmlNodeDA_1.ChildNodes
                                                                                    strNodeName = xmlNodeDA_1.Name
                                                                                    If strNodeName = "#text" Then
                                                                                    Else
                                                                                        Select Case strNodeName
                                                                                            ' PartyCRNumber takes the trimmed ID text as sent,
                                                                                            ' with no format check.
                                                                                            Case "ID"
                                                                                                objclsParty.PartyCRNumber = xmlNodeDA_1.InnerText.Trim()
                                                                                        End Select
                                                                                    End If
                                                                                Next
                                                                            Case "PartyName"
                                                                                For Each xmlNodePN As XmlNode In xmlNode4_12
                                                                                    Dim xmlNode5 As XmlNodeList = xmlNodePN.ChildNodes
                                                                                    strNodeName = xmlNodePN.Name
                                                                                    If strNodeName = "#text" Then
                                                                                    Else
                                                                                        Select Case strNodeName
                                                                                            Case "Name"
                                                                                                If Len(objclsParty.PartyName1) <= 0 Then
                                                                                                    ' Only the first two Name elements are kept, and the
                                                                                                    ' first is cut to 50 characters. A third Name finds
                                                                                                    ' both slots set and is ignored.
                                                                                                    If Len(xmlNodePN.InnerText.Trim()) > 50 Then
                                                                                                        objclsParty.PartyName1 = Mid(xmlNodePN.InnerText.Trim(), 1, 50)
                                                                                                    Else
                                                                                                        objclsParty.PartyName1 = xmlNodePN.InnerText.Trim()
                                                                                                    End If
                                                                                                ElseIf Len(objclsParty.PartyName2) <= 0 Then
                                                                                                    If Len(xmlNodePN.InnerText.Trim()) > 50 Then
                                                                                                        objclsParty.PartyName2 = Mid(xmlNodePN.InnerText.Trim(), 51, 50)
                                                                                                    Else
                                                                                                        objclsParty.PartyName2 = xmlNodePN.InnerText.Trim()
                                                                                                    End If
                                                                                                End If
                                                                                        End Select
                                                                                    End If
                                                                                Next
                                                                        End Select
                                                                    End If
                                                                Next
                                                                ' As with the declarant, the agent party is added
                                                                ' only after its children are read, so the order of
                                                                ' Parties follows the order of the party elements in
                                                                ' the XML.
                                                                objInPayment.Parties.Add(objclsParty)
                                                            ' The freight forwarder uses code FW and is read
                                                            ' exactly like the declaring agent, including the
                                                            ' 50-character cut on the first name.
                                                            Case "FreightForwarderParty"
                                                                objclsParty = New TradEPermit.UC.Party(strJobNumber & strCRNumber & strUserID & "FW")
                                                                objclsParty.JobNumber = strJobNumber
                                                                objclsParty.CRNumber = strCRNumber
                                                                objclsParty.UserID = strUserID
                                                                objclsParty.Type = "FW"
                                                                For Each xmlNodeFW As XmlNode In xmlNode4_10
                                                                    Dim xmlNode4_14 As XmlNodeList = xmlNodeFW.ChildNodes
                                                                    strNodeName = xmlNodeFW.Name
                                                                    If strNodeName = "#text" Then
                                                                    Else
                                                                        Select Case strNodeName
                                                                            Case "PartyIdentification"
                                                                                For Each xmlNodeFW_1 As XmlNode In xmlNode4_14
                                                                                    Dim xmlNode14_19 As XmlNodeList = xmlNodeFW_1.ChildNodes
                                                                                    strNodeName = xmlNodeFW_1.Name
                                                                                    If strNodeName = "#text" Then
                                                                                    Else
                                                                                        Select Case strNodeName
                                                                                            Case "ID"
                                                                                                ' The last ID under PartyIdentification wins, as for
                                                                                                ' the declaring agent.
                                                                                                objclsParty.PartyCRNumber = xmlNodeFW_1.InnerText.Trim()
                                                                                        End Select
                                                                                    End If
                                                                                Next
                                                                            Case "PartyName"
                                                                                For Each xmlNodeFWPN As XmlNode In xmlNode4_14
                                                                                    Dim xmlNode4_20 As XmlNodeList = xmlNodeFWPN.ChildNodes

                                                                                    strNodeName = xmlNodeFWPN.Name
                                                                                    If strNodeName = "#text" Then
                                                                                    Else
                                                                                        Select Case strNodeName
                                                                                            Case "Name"
                                                                                                If Len(objclsParty.PartyName1) <= 0 Then
                                                                                                    If Len(xmlNodeFWPN.InnerText.Trim()) > 50 Then
                                                                                                        objclsParty.PartyName1 = Mid(xmlNodeFWPN.InnerText.Trim(), 1, 50)
                                                                                                    Else
                                                                                                        objclsParty.PartyName1 = xmlNodeFWPN.InnerText.Trim()
                                                                                                    End If
                                                                                                ElseIf Len(objclsParty.PartyName2) <= 0 Then
                                                                                                    If Len(xmlNodeFWPN.InnerText.Trim()) > 50 Then
                                                                                                        objclsParty.PartyName2 = Mid(xmlNodeFWPN.InnerText.Trim(), 51, 50)
                                                                                                    Else
                                                                                                        objclsParty.PartyName2 = xmlNodeFWPN.InnerText.Trim()
                                                                                                    End If
                                                                                                End If
                                                                                        End Select
                                                                                    End If
                                                                                Next
                                                                        End Select
                                                                    End If
                                                                Next
                                                                objInPayment.Parties.Add(objclsParty)
                                                            ' The inward carrier agent uses code CG and has the
                                                            ' same layout and 50-character limit as the
                                                            ' declaring agent.
                                                            Case "InwardCarrierAgentParty"
                                                                objclsParty = New TradEPermit.UC.Party(strJobNumber & strCRNumber & strUserID & "CG")
                                                                objclsParty.JobNumber = strJobNumber
                                                                objclsParty.CRNumber = strCRNumber
                                                                objclsParty.UserID = strUserID
                                                                objclsParty.Type = "CG"
                                                                For Each xmlNodeCG As XmlNode In xmlNode4_10
                                                                    Dim xmlNode4_15 As XmlNodeList = xmlNodeCG.ChildNodes
                                                                    strNodeName = xmlNodeCG.Name
                                                                    If strNodeName = "#text" Then
                                                                    Else
                                                                        Select Case strNodeName
                                                                            Case "PartyIdentification"
                                                                                For Each xmlNodeCG_1 As XmlNode In xmlNode4_15
                                                                                    Dim xmlNode4_16 As XmlNodeList = xmlNodeCG_1.ChildNodes
                                                                                    strNodeName = xmlNodeCG_1.Name
                                                                                    If strNodeName = "#text" Then
                                                                                    Else
                                                                                        Select Case strNodeName
                                                                                            Case "ID"
                                                                                                objclsParty.PartyCRNumber = xmlNodeCG_1.InnerText.Trim()
                                                                                        End Select
                                                                                    End If
                                                                                Next
                                                                            Case "PartyName"
                                                                                For Each xmlNodeCGPN As XmlNode In xmlNode4_15
                                                                                    Dim xmlNode4_17 As XmlNodeList = xmlNodeCGPN.ChildNodes
                                                                                    strNodeName = xmlNodeCGPN.Name
                                                                                    If strNodeName = "#text" Then
                                                                                    Else
                                                                                        Select Case strNodeName
                                                                                            Case "Name"
                                                                                                If Len(objclsParty.PartyName1) <= 0 Then
                                                                                                    If Len(xmlNodeCGPN.InnerText.Trim()) > 50 Then
                                                                                                        objclsParty.PartyName1 = Mid(xmlNodeCGPN.InnerText.Trim(), 1, 50)
                                                                                                    Else
                                                                                                        objclsParty.PartyName1 = xmlNodeCGPN.InnerText.Trim()
                                                                                                    End If
                                                                                                ElseIf Len(objclsParty.PartyName2) <= 0 Then
                                                                                                    If Len(xmlNodeCGPN.InnerText.Trim()) > 50 Then
                                                                                                        objclsParty.PartyName2 = Mid(xmlNodeCGPN.InnerText.Trim(), 51, 50)
                                                                                                    Else
                                                                                                        objclsParty.PartyName2 = xmlNodeCGPN.InnerText.Trim()
                                                                                                    End If
                                                                                                End If
                                                                                        End Select
                                                                                    End If
                                                                                Next
                                                                        End Select
                                                                    End If
                                                                Next
                                                                objInPayment.Parties.Add(objclsParty)
                                                            ' The importer uses code IM. Its layout matches the
                                                            ' agent parties, apart from how PartyIdentification
                                                            ' is scanned and the shorter name limit.
                                                            Case "ImporterParty"
                                                                objclsParty = New TradEPermit.UC.Party(strJobNumber & strCRNumber & strUserID & "IM")
                                                                objclsParty.JobNumber = strJobNumber
                                                                objclsParty.CRNumber = strCRNumber
                                                                objclsParty.UserID = strUserID
                                                                objclsParty.Type = "IM"
                                                                For Each xmlNodeIM As XmlNode In xmlNode4_10
                                                                    Dim xmlNode4_18 As XmlNodeList = xmlNodeIM.ChildNodes
                                                                    strNodeName = xmlNodeIM.Name
                                                                    If strNodeName = "#text" Then
                                                                    Else
                                                                        Select Case strNodeName
                                                                            Case "PartyIdentification"
                                                                                For Each xmlNodeIM_1 As XmlNode In xmlNode4_18
                                                                                    Dim xmlNode4_19 As XmlNodeList = xmlNodeIM_1.ChildNodes
                                                                                    strNodeName = xmlNodeIM_1.Name
                                                                                    ' Equals with "ID" is false for text nodes and for
                                                                                    ' any other child, so no separate #text test is
                                                                                    ' needed here.
                                                                                    If strNodeName.Equals("ID") Then
                                                                                        objclsParty.PartyCRNumber = xmlNodeIM_1.InnerText.Trim()
                                                                                    End If
                                                                                Next
                                                                            Case "PartyName"
                                                                                For Each xmlNodeIMPN As XmlNode In xmlNode4_18
                                                                                    Dim xmlNode4_20 As XmlNodeList = xmlNodeIMPN.ChildNodes
                                                                                    strNodeName = xmlNodeIMPN.Name
                                                                                    If strNodeName = "#text" Then

                                                                                    Else
                                                                                        Select Case strNodeName
                                                                                            Case "Name"
                                                                                                If Len(objclsParty.PartyName1) <= 0 Then
                                                                                                    ' The importer name limit is 35 characters, not the
                                                                                                    ' 50 used for the other parties. A 40-character
                                                                                                    ' first name keeps characters 1 to 35.
                                                                                                    If Len(xmlNodeIMPN.InnerText.Trim()) > 35 Then
                                                                                                        ' For example, a 40-character first name keeps
                                                                                                        ' characters 1 to 35, and characters 36 to 40 are
                                                                                                        ' not stored in PartyName1.
                                                                                                        objclsParty.PartyName1 = Mid(xmlNodeIMPN.InnerText.Trim(), 1, 35)
                                                                                                    Else
                                                                                                        objclsParty.PartyName1 = xmlNodeIMPN.InnerText.Trim()
                                                                                                    End If
                                                                                                ElseIf Len(objclsParty.PartyName2) <= 0 Then
                                                                                                    If Len(xmlNodeIMPN.InnerText.Trim()) > 35 Then
                                                                                                        objclsParty.PartyName2 = Mid(xmlNodeIMPN.InnerText.Trim(), 36, 35)
                                                                                                    Else
                                                                                                        objclsParty.PartyName2 = xmlNodeIMPN.InnerText.Trim()
                                                                                                    End If
                                                                                                End If
                                                                                        End Select
                                                                                    End If
                                                                                Next
                                                                        End Select
                                                                    End If
                                                                Next
                                                                objInPayment.Parties.Add(objclsParty)
                                                            ' The claimant uses code CC and has two nested
                                                            ' groups. PartyDetail holds PartyIdentification and
                                                            ' PartyName in the agent layout, and
                                                            ' ClaimantInformation holds a CodeValue for ICNumber
                                                            ' and a Name.
                                                            Case "ClaimantParty"
                                                                objclsParty = New TradEPermit.UC.Party(strJobNumber & strCRNumber & strUserID & "CC")
                                                                objclsParty.JobNumber = strJobNumber
                                                                objclsParty.CRNumber = strCRNumber
                                                                objclsParty.UserID = strUserID
                                                                objclsParty.Type = "CC"
                                                                For Each xmlNodeCC As XmlNode In xmlNode4_10
                                                                    Dim xmlNode4_21 As XmlNodeList = xmlNodeCC.ChildNodes
                                                                    strNodeName = xmlNodeCC.Name
                                                                    If strNodeName = "#text" Then
                                                                    Else
                                                                        Select Case strNodeName
                                                                            ' PartyDetail adds one more level of nesting, so its
                                                                            ' PartyIdentification and PartyName are
                                                                            ' grandchildren of ClaimantParty.
                                                                            Case "PartyDetail"
                                                                                For Each xmlNodePD As XmlNode In xmlNode4_21
                                                                                    Dim xmlNode4_22 As XmlNodeList = xmlNodePD.ChildNodes
                                                                                    strNodeName = xmlNodePD.Name
                                                                                    If strNodeName = "#text" Then
                                                                                    Else
                                                                                        Select Case strNodeName
                                                                                            Case "PartyIdentification"
                                                                                                For Each xmlNodePD_1 As XmlNode In xmlNode4_22
                                                                                                    Dim xmlNode4_23 As XmlNodeList = xmlNodePD_1.ChildNodes
                                                                                                    strNodeName = xmlNodePD_1.Name
                                                                                                    ' As for the importer, only the ID child is matched,
                                                                                                    ' and text nodes fail the Equals test.
                                                                                                    If strNodeName.Equals("ID") Then
                                                                                                        objclsParty.PartyCRNumber = xmlNodePD_1.InnerText.Trim()
                                                                                                    End If
                                                                                                Next
                                                                                            Case "PartyName"
                                                                                                For Each xmlNodePDPN As XmlNode In xmlNode4_22
                                                                                                    Dim xmlNode4_24 As XmlNodeList = xmlNodePDPN.ChildNodes
                                                                                                    strNodeName = xmlNodePDPN.Name
                                                                                                    If strNodeName = "#text" Then
                                                                                                    Else
                                                                                                        Select Case strNodeName
                                                                                                            Case "Name"
                                                                                                                If Len(objclsParty.PartyName1) <= 0 Then
                                                                                                                    If Len(xmlNodePDPN.InnerText.Trim()) > 50 Then
                                                                                                                        objclsParty.PartyName1 = Mid(xmlNodePDPN.InnerText.Trim(), 1, 50)
                                                                                                                    Else
                                                                                                                        objclsParty.PartyName1 = xmlNodePDPN.InnerText.Trim()
                                                                                                                    End If
                                                                                                                ElseIf Len(objclsParty.PartyName2) <= 0 Then
                                                                                                                    If Len(xmlNodePDPN.InnerText.Trim()) > 50 Then
                                                                                                                        objclsParty.PartyName2 = Mid(xmlNodePDPN.InnerText.Trim(), 51, 50)
                                                                                                                    Else
                                                                                                                        objclsParty.PartyName2 = xmlNodePDPN.InnerText.Trim()
                                                                                                                    End If
                                                                                                                End If
                                                                                                        End Select
                                                                                                    End If
                                                                                                Next
                                                                                        End Select
                                                                                    End If
                                                                                Next
                                                                            Case "ClaimantInformation"
                                                                                For Each xmlNodeClaimInf As XmlNode In xmlNode4_21
                                                                                    Dim xmlNode4_26 As XmlNodeList = xmlNodeClaimInf.ChildNodes
                                                                                    strNodeName = xmlNodeClaimInf.Name
                                                                                    If strNodeName = "#text" Then
                                                                                    Else
                                                                                        Select Case strNodeName
                                                                                            Case "CodeValue"
                                                                                                ' CodeValue under ClaimantInformation fills
                                                                                                ' ICNumber, the same field the declarant's
                                                                                                ' PersonInformation uses.
                                                                                                objclsParty.ICNumber = xmlNodeClaimInf.InnerText.Trim
                                                                                            Case "Name"
                                                                                                ' PartyName1 is taken from ClaimantInformation only
                                                                                                ' if PartyDetail has not already filled it.
                                                                                                ' Whichever of the two comes first in the XML
                                                                                                ' supplies the claimant name.
                                                                                                If Len(objclsParty.PartyName1) <= 0 Then
                                                                                                    If Len(xmlNodeClaimInf.InnerText.Trim) > 0 Then
                                                                                                        objclsParty.PartyName1 = xmlNodeClaimInf.InnerText.Trim
                                                                                                    End If
                                                                                                End If
                                                                                        End Select
                                                                                    End If
                                                                                Next
                                                                        End Select
                                                                    End If
                                                                Next
                                                                ' The claimant party carries fields from both groups
                                                                ' once all its children have been read.
                                                                objInPayment.Parties.Add(objclsParty)
                                                        End Select

                                                    End If
                                                Next
                                            Case "Licence"
                                                ' With f starting at 1, a fifth or later Licence
                                                ' element fails this test and is skipped. f still
                                                ' advances for it.
                                                If (f < 5) Then
                                                    ' Licence entries are reached through Count - 1, so
                                                    ' each write lands on the entry just added, even if
                                                    ' Licences already held entries.
                                                    objInPayment.Licences.Add(New TradEPermit.UC.Licence())
                                                    objInPayment.Licences(objInPayment.Licences.Count - 1).JobNumber = strJobNumber
                                                    objInPayment.Licences(objInPayment.Licences.Count - 1).CRNumber = strCRNumber
                                                    ' Job, CR and user come from the caller's arguments,
                                                    ' not from the XML.
                                                    objInPayment.Licences(objInPayment.Licences.Count - 1).UserID = strUserID
                                                    ' InnerText joins the text of every descendant, so a
                                                    ' Licence element with child elements yields their
                                                    ' texts run together as one IDNumber.
                                                    objInPayment.Licences(objInPayment.Licences.Count - 1).IDNumber = xmlNodeInPayment.InnerText.Trim()
                                                    objInPayment.Licences(objInPayment.Licences.Count - 1).SequenceNumber = (f + 1)

                                                End If
                                                ' f is never reset inside this method, so the limit
                                                ' of four Licence elements applies across all
                                                ' InPayment nodes in xmlBase2 together.
                                                f = (f + 1)
                                            ' Each kept SupportingDocumentReference becomes one
                                            ' SupportingDocRef, which is filled completely before
                                            ' it is added to the list.
                                            Case "SupportingDocumentReference"
                                                Dim supRef As TradEPermit.UC.SupportingDocRef
                                                ' Up to ten SupportingDocumentReference elements are
                                                ' kept (h = 0 to 9), and later ones are skipped.
                                                If h < 10 Then
                                                    supRef = New TradEPermit.UC.SupportingDocRef()
                                                    supRef.JobNumber = strJobNumber
                                                    supRef.CRNumber = strCRNumber
                                                    ' The job, CR and user values come from the caller's
                                                    ' arguments, as for every other entry type.
                                                    supRef.UserID = strUserID
                                                    ' Document references are numbered 1 to 10 in
                                                    ' document order, and the numbering is never read
                                                    ' from the XML.
                                                    supRef.SequenceNumber = (h + 1)
                                                    ' An entry is added even when DocumentID and
                                                    ' Filename are both missing, and it carries only the
                                                    ' job, CR, user and sequence fields.
                                                    For Each xmlNode2_1 As XmlNode In xmlNode3
                                                        Dim xmlNode2_2 As XmlNodeList = xmlNode2_1.ChildNodes
                                                        strNodeName = xmlNode2_1.Name
                                                        If strNodeName = "#text" Then
                                                        Else
                                                            Select Case strNodeName
                                                                Case "DocumentID"
                                                                    ' A repeated DocumentID or Filename keeps the later
                                                                    ' value, and both are stored as trimmed text.
                                                                    supRef.DocumentID = xmlNode2_1.InnerText.Trim()
                                                                Case "Filename"
                                                                    supRef.FileName = xmlNode2_1.InnerText.Trim()
                                                            End Select
                                                        End If
                                                    Next
                                                    ' The object is filled first and added afterwards,
                                                    ' so no list index is used, and the entry is correct
                                                    ' whatever SupportingDocRefs held on entry.
                                                    objInPayment.SupportingDocRefs.Add(supRef)
                                                    ' h rises only for kept elements, so the eleventh
                                                    ' and later references leave it at 10.
                                                    h = h + 1
                                                End If

                                            Case "Invoice"
                                                ' Up to 20 Invoice elements are kept (invoiceIndex =
                                                ' 0 to 19), and later ones are skipped without
                                                ' error.
                                                If (invoiceIndex < 20) Then
                                                    objInPayment.Invoices.Add(New TradEPermit.UC.Invoice())
                                                    ' Invoices(invoiceIndex) is the entry just added
                                                    ' only while the Invoices list was empty on entry.
                                                    objInPayment.Invoices(invoiceIndex).JobNumber = strJobNumber
                                                    objInPayment.Invoices(invoiceIndex).CRNumber = strCRNumber
                                                    objInPayment.Invoices(invoiceIndex).UserID = strUserID
                                                    ' SequenceNumber follows position: the first kept
                                                    ' invoice gets 1 and the twentieth gets 20. It is
                                                    ' never read from the XML.
                                                    objInPayment.Invoices(invoiceIndex).SequenceNumber = (invoiceIndex + 1)
                                                    ' Every child of this Invoice element writes to
                                                    ' Invoices(invoiceIndex), which stays fixed until
                                                    ' the loop ends.
                                                    For Each xmlNodeInvoice As XmlNode In xmlNode3
                                                        Dim xmlNode4_51 As XmlNodeList = xmlNodeInvoice.ChildNodes
                                                        strNodeName = xmlNodeInvoice.Name
                                                        If strNodeName = "#text" Then
                                                        Else
                                                            Select Case strNodeName
                                                                Case "InvoiceNumber"
                                                                    ' The invoice number is stored as trimmed text.
                                                                    ' Nothing here checks it against other invoices, so
                                                                    ' two invoices may carry the same number.
                                                                    objInPayment.Invoices(invoiceIndex).InvoiceNumber = xmlNodeInvoice.InnerText.Trim()
                                                                Case "InvoiceDate"
                                                                    ' The invoice date must start with yyyyMMdd. Shorter
                                                                    ' or invalid text throws, and the declaration is
                                                                    ' rejected.
                                                                    objInPayment.Invoices(invoiceIndex).InvoiceDate = New Date(Convert.ToInt32(xmlNodeInvoice.InnerText.Trim().Substring(0, 4)), Convert.ToInt32(xmlNodeInvoice.InnerText.Trim().Substring(4, 2)), Convert.ToInt32(xmlNodeInvoice.InnerText.Trim().Substring(6, 2)))
                                                                ' SupplierManufacturerParty supplies a code and up
                                                                ' to two names, which are stored on the invoice
                                                                ' itself, not as a Party entry.
                                                                Case "SupplierManufacturerParty"
                                                                    For Each xmlNodeInvoiceSup As XmlNode In xmlNode4_51
                                                                        Dim xmlNode4_52 As XmlNodeList = xmlNodeInvoiceSup.ChildNodes
                                                                        strNodeName = xmlNodeInvoiceSup.Name
                                                                        If strNodeName = "#text" Then
                                                                        Else
                                                                            Select Case strNodeName
                                                                                Case "CodeValue"
                                                                                    ' The code is stored as trimmed text, and a repeated
                                                                                    ' CodeValue keeps the later one.
                                                                                    objInPayment.Invoices(invoiceIndex).SupplierManufacturerCode = xmlNodeInvoiceSup.InnerText.Trim()
                                                                                Case "Name"
                                                                                    If Len(objInPayment.Invoices(invoiceIndex).SupplierManufacturerName1) <= 0 Then
                                                                                        ' Only two supplier names are kept, and they are not
                                                                                        ' truncated here, unlike the party names. A third
                                                                                        ' Name element is dropped.
                                                                                        objInPayment.Invoices(invoiceIndex).SupplierManufacturerName1 = xmlNodeInvoiceSup.InnerText.Trim()
                                                                                    ElseIf Len(objInPayment.Invoices(invoiceIndex).SupplierManufacturerName2) <= 0 Then
                                                                                        objInPayment.Invoices(invoiceIndex).SupplierManufacturerName2 = xmlNodeInvoiceSup.InnerText.Trim()
                                                                                    End If
                                                                            End Select
                                                                        End If
                                                                    Next
                                                                ' Both element names write to the same field, so if
                                                                ' both are present, the one later in the XML wins.
                                                                Case "UnitPriceTermValue", "UnitPriceTermType"
                                                                    ' The trimmed text is stored as sent, with no check
                                                                    ' against a list of codes.
                                                                    objInPayment.Invoices(invoiceIndex).UnitPriceTermType = xmlNodeInvoice.InnerText.Trim()
                                                                ' TotalInvoiceValue, FreightCharge, InsuranceCharge
                                                                ' and OtherTaxableCharge share one shape: an Amount
                                                                ' with a currencyID attribute and an ExchangeRate,
                                                                ' plus ChargePercent in the last three. Each loop
                                                                ' declares its own loop variable, so nothing carries
                                                                ' from one group to the next.
                                                                Case "TotalInvoiceValue"
                                                                    For Each xmlNodeInvoiceTot As XmlNode In xmlNode4_51
                                                                        Dim xmlNode4_53 As XmlNodeList = xmlNodeInvoiceTot.ChildNodes
                                                                        strNodeName = xmlNodeInvoiceTot.Name
                                                                        If strNodeName = "#text" Then
                                                                        Else
                                                                            Select Case strNodeName
                                                                                Case "Amount"
                                                                                    ' An Amount that is empty after Trim is skipped,
                                                                                    ' leaving TotalInvoiceAmount at whatever value it
                                                                                    ' had. Its currencyID attribute is still read below.
                                                                                    If Len(xmlNodeInvoiceTot.InnerText.Trim()) <> 0 Then
                                                                                        objInPayment.Invoices(invoiceIndex).TotalInvoiceAmount = Convert.ToDouble(xmlNodeInvoiceTot.InnerText.Trim())
                                                                                    End If
                                                                                    ' Unlike the Attributes(0) reads elsewhere, this
                                                                                    ' loop matches currencyID by name. So attribute
                                                                                    ' order does not matter here, and an Amount with no
                                                                                    ' attributes leaves the currency unset, as there.
                                                                                    For Each xmlAttribInvoiceTot As XmlAttribute In xmlNodeInvoiceTot.Attributes
                                                                                        If xmlAttribInvoiceTot.Name = "currencyID" Then
                                                                                            objInPayment.Invoices(invoiceIndex).TotalInvoiceCurrencyCode = xmlAttribInvoiceTot.Value
                                                                                        End If
                                                                                    Next
                                                                                Case "ExchangeRate"
                                                                                    ' ExchangeRate has no empty check, so empty text
                                                                                    ' throws a FormatException and ends the parse.
                                                                                    objInPayment.Invoices(invoiceIndex).TotalInvoiceExchangeRate = Convert.ToDouble(xmlNodeInvoiceTot.InnerText.Trim())
                                                                            End Select
                                                                        End If
                                                                    Next
                                                                Case "FreightCharge"
                                                                    For Each xmlNodeInvoiceTot As XmlNode In xmlNode4_51
                                                                        Dim xmlNode4_54 As XmlNodeList = xmlNodeInvoiceTot.ChildNodes
                                                                        strNodeName = xmlNodeInvoiceTot.Name
                                                                        If strNodeName = "#text" Then
                                                                        Else
                                                                            Select Case strNodeName
                                                                                Case "Amount"
                                                                                    ' An empty freight Amount is stored as 0 rather than
                                                                                    ' skipped or rejected. This differs from the invoice
                                                                                    ' total, which is left unchanged, and from insurance
                                                                                    ' and other charges, where empty text throws.
                                                                                    If Len(xmlNodeInvoiceTot.InnerText.Trim()) > 0 Then
                                                                                        objInPayment.Invoices(invoiceIndex).FreightChargeAmount = Convert.ToDouble(xmlNodeInvoiceTot.InnerText.Trim())
                                                                                    Else
                                                                                        objInPayment.Invoices(invoiceIndex).FreightChargeAmount = 0.00
                                                                                    End If
                                                                                    ' The currency is read whether the Amount was empty
                                                                                    ' or not, so an empty freight Amount with a
                                                                                    ' currencyID still stores the currency beside the 0.
                                                                                    For Each xmlAttribFreighTot As XmlAttribute In xmlNodeInvoiceTot.Attributes
                                                                                        If xmlAttribFreighTot.Name = "currencyID" Then
                                                                                            objInPayment.Invoices(invoiceIndex).FreightChargeCurrencyCode = xmlAttribFreighTot.Value
                                                                                        End If
                                                                                    Next
                                                                                Case "ExchangeRate"
                                                                                    ' An empty freight ExchangeRate throws, unlike an
                                                                                    ' empty freight Amount, which becomes 0.
                                                                                    objInPayment.Invoices(invoiceIndex).FreightChargeExchangeRate = Convert.ToDouble(xmlNodeInvoiceTot.InnerText.Trim())
                                                                                Case "ChargePercent"
                                                                                    ' ChargePercent is stored as a Double, so fractional
                                                                                    ' percentages such as "2.5" are accepted, unlike the
                                                                                    ' tax percent under Tariff.
                                                                                    objInPayment.Invoices(invoiceIndex).FreightChargePercent = Convert.ToDouble(xmlNodeInvoiceTot.InnerText.Trim())
                                                                            End Select
                                                                        End If
                                                                    Next
                                                                Case "InsuranceCharge"
                                                                    For Each xmlNodeInvoiceTot As XmlNode In xmlNode4_51
                                                                        Dim xmlNode4_55 As XmlNodeList = xmlNodeInvoiceTot.ChildNodes
                                                                        strNodeName = xmlNodeInvoiceTot.Name
                                                                        If strNodeName = "#text" Then
                                                                        Else
                                                                            Select Case strNodeName
                                                                                Case "Amount"
                                                                                    objInPayment.Invoices(invoiceIndex).InsuranceChargeAmount = Convert.ToDouble(xmlNodeInvoiceTot.InnerText.Trim())
                                                                                    For Each xmlAttribInsCharge As XmlAttribute In xmlNodeInvoiceTot.Attributes
                                                                                        If xmlAttribInsCharge.Name = "currencyID" Then
                                                                                            ' The currency is matched by attribute name, so its
                                                                                            ' position among the attributes does not matter.
                                                                                            objInPayment.Invoices(invoiceIndex).InsuranceChargeCurrencyCode = xmlAttribInsCharge.Value
                                                                                        End If
                                                                                    Next
                                                                                Case "ExchangeRate"
                                                                                    ' The insurance exchange rate and percent have no
                                                                                    ' empty checks and throw on empty text.
                                                                                    objInPayment.Invoices(invoiceIndex).InsuranceChargeExchangeRate = Convert.ToDouble(xmlNodeInvoiceTot.InnerText.Trim())
                                                                                Case "ChargePercent"
                                                                                    objInPayment.Invoices(invoiceIndex).InsuranceChargePercent = Convert.ToDouble(xmlNodeInvoiceTot.InnerText.Trim())
                                                                            End Select
                                                                        End If
                                                                    Next
                                                                Case "OtherTaxableCharge"
                                                                    For Each xmlNodeInvoiceTot As XmlNode In xmlNode4_51
                                                                        Dim xmlNode4_56 As XmlNodeList = xmlNodeInvoiceTot.ChildNodes
                                                                        strNodeName = xmlNodeInvoiceTot.Name
                                                                        If strNodeName = "#text" Then
                                                                        Else
                                                                            Select Case strNodeName
                                                                                Case "Amount"
                                                                                    ' As with insurance, an empty Amount throws here and
                                                                                    ' ends the parse.
                                                                                    objInPayment.Invoices(invoiceIndex).OtherTaxableChargeAmount = Convert.ToDouble(xmlNodeInvoiceTot.InnerText.Trim())
                                                                                    For Each xmlAttribTaxableCharge As XmlAttribute In xmlNodeInvoiceTot.Attributes
                                                                                        If xmlAttribTaxableCharge.Name = "currencyID" Then
                                                                                            objInPayment.Invoices(invoiceIndex).OtherTaxableChargeCurrencyCode = xmlAttribTaxableCharge.Value
                                                                                        End If
                                                                                    Next
                                                                                Case "ExchangeRate"
                                                                                    ' As with insurance, empty ExchangeRate or
                                                                                    ' ChargePercent text throws.
                                                                                    objInPayment.Invoices(invoiceIndex).OtherTaxableChargeExchangeRate = Convert.ToDouble(xmlNodeInvoiceTot.InnerText.Trim())
                                                                                Case "ChargePercent"
                                                                                    objInPayment.Invoices(invoiceIndex).OtherTaxableChargePercent = Convert.ToDouble(xmlNodeInvoiceTot.InnerText.Trim())
                                                                            End Select
                                                                        End If
                                                                    Next
                                                            End Select
                                                        End If
                                                    Next
                                                    ' invoiceIndex advances only after every child of
                                                    ' the invoice has been read, so all the writes above
                                                    ' reach the same entry.
                                                    invoiceIndex = (invoiceIndex + 1)
                                                End If
                                            Case "Item"
                                                ' Up to 50 Item elements are kept (j = 0 to 49), and
                                                ' later ones are skipped without error. Their
                                                ' per-item counters are not touched.
                                                If (j < 50) Then
                                                    ' Items(j) is the entry just added only while the
                                                    ' Items list was empty on entry.
                                                    objInPayment.Items.Add(New TradEPermit.UC.Item())
                                                    ' Job, CR and user are set once here, before any
                                                    ' child is read, unlike transport equipment entries,
                                                    ' which set them for each child.
                                                    objInPayment.Items(j).JobNumber = strJobNumber
                                                    objInPayment.Items(j).CRNumber = strCRNumber
                                                    objInPayment.Items(j).UserID = strUserID
                                                    ' This position-based number is a default: an
                                                    ' ItemSequenceNumeric element replaces it.
                                                    objInPayment.Items(j).SequenceNumber = (j + 1)
                                                    ' Every child of this Item writes to Items(j). j
                                                    ' changes only after this loop, together with the
                                                    ' resets of k, m, c and l.
                                                    For Each xmlNodeItem As XmlNode In xmlNode3
                                                        ' xmlNode4_25 holds the grandchildren read by group
                                                        ' cases such as ItemQuantity, TransactionValue,
                                                        ' CASCProduct, PackingDescription and Tariff.
                                                        Dim xmlNode4_25 As XmlNodeList = xmlNodeItem.ChildNodes
                                                        strNodeName = xmlNodeItem.Name
                                                        If strNodeName = "#text" Then
                                                        Else
                                                            Select Case strNodeName
                                                                Case "ItemSequenceNumeric"
                                                                    ' The XML sequence number replaces the default.
                                                                    ' Child records still use j + 1 as their ItemNumber,
                                                                    ' so the two can differ when the XML numbering does
                                                                    ' not run 1, 2, 3.
                                                                    objInPayment.Items(j).SequenceNumber = Convert.ToInt32(xmlNodeItem.InnerText.Trim())
                                                                Case "ItemHarmonizedSystemCode"
                                                                    ' The HS code is stored as trimmed text with no
                                                                    ' format check, and a repeated element keeps the
                                                                    ' later value.
                                                                    objInPayment.Items(j).HSCode = xmlNodeItem.InnerText.Trim()
                                                                Case "GoodsDescription"
                                                                    ' Each GoodsDescription adds one ItemDescription,
                                                                    ' and l is its index within the current item. The
                                                                    ' text is split into 50-character slices across
                                                                    ' Description1 to Description11, and text past
                                                                    ' character 550 is not kept. For example, a
                                                                    ' 120-character description gives Description1 =
                                                                    ' characters 1 to 50, Description2 = 51 to 100 and
                                                                    ' Description3 = 101 to 120.
                                                                    objInPayment.Items(j).ItemDescriptions.Add(New TradEPermit.UC.ItemDescription())
                                                                    ' Every description from GoodsDescription is tagged
                                                                    ' with the fixed type GDS. No other description type
                                                                    ' is created in this method.
                                                                    objInPayment.Items(j).ItemDescriptions(l).DescriptionType = "GDS"
                                                                    objInPayment.Items(j).ItemDescriptions(l).JobNumber = strJobNumber
                                                                    objInPayment.Items(j).ItemDescriptions(l).CRNumber = strCRNumber
                                                                    objInPayment.Items(j).ItemDescriptions(l).UserID = strUserID
                                                                    ' ItemNumber is the item's position in this
                                                                    ' declaration (j + 1), not its ItemSequenceNumeric
                                                                    ' value.
                                                                    objInPayment.Items(j).ItemDescriptions(l).ItemNumber = (j + 1)
                                                                    ' Each slot is written only while it is still empty,
                                                                    ' and Len returns 0 for both Nothing and an empty
                                                                    ' string. Every block assigns the same
                                                                    ' SequenceNumber, l + 1, so that is the final value
                                                                    ' whichever blocks run.
                                                                    If Len(objInPayment.Items(j).ItemDescriptions(l).Description1) <= 0 Then
                                                                        objInPayment.Items(j).ItemDescriptions(l).SequenceNumber = (l + 1)
                                                                        If Len(xmlNodeItem.InnerText.Trim()) > 50 Then
                                                                            ' Mid is 1-based and returns only the characters
                                                                            ' that exist, so a slice that runs past the end of
                                                                            ' the text is shorter rather than an error.
                                                                            objInPayment.Items(j).ItemDescriptions(l).Description1 = Mid(xmlNodeItem.InnerText.Trim(), 1, 50)
                                                                        Else
                                                                            objInPayment.Items(j).ItemDescriptions(l).Description1 = xmlNodeItem.InnerText.Trim()
                                                                        End If
                                                                    End If
                                                                    ' Slot n tests for a length above 50 × (n − 1) and
                                                                    ' takes 50 characters from position 50 × (n − 1) +
                                                                    ' 1. A text of exactly 50 characters fills
                                                                    ' Description1 only and leaves the other slots
                                                                    ' unset.
                                                                    If Len(objInPayment.Items(j).ItemDescriptions(l).Description2) <= 0 Then
                                                                        objInPayment.Items(j).ItemDescriptions(l).SequenceNumber = (l + 1)
                                                                        If Len(xmlNodeItem.InnerText.Trim()) > 50 Then
                                                                            objInPayment.Items(j).ItemDescriptions(l).Description2 = Mid(xmlNodeItem.InnerText.Trim(), 51, 50)
                                                                        End If
                                                                    End If
                                                                    If Len(objInPayment.Items(j).ItemDescriptions(l).Description3) <= 0 Then
                                                                        objInPayment.Items(j).ItemDescriptions(l).SequenceNumber = (l + 1)
                                                                        If Len(xmlNodeItem.InnerText.Trim()) > 100 Then
                                                                            objInPayment.Items(j).ItemDescriptions(l).Description3 = Mid(xmlNodeItem.InnerText.Trim(), 101, 50)
                                                                        End If
                                                                    End If
                                                                    If Len(objInPayment.Items(j).ItemDescriptions(l).Description4) <= 0 Then
                                                                        objInPayment.Items(j).ItemDescriptions(l).SequenceNumber = (l + 1)
                                                                        If Len(xmlNodeItem.InnerText.Trim()) > 150 Then
                                                                            objInPayment.Items(j).ItemDescriptions(l).Description4 = Mid(xmlNodeItem.InnerText.Trim(), 151, 50)
                                                                        End If
                                                                    End If
                                                                    If Len(objInPayment.Items(j).ItemDescriptions(l).Description5) <= 0 Then
                                                                        objInPayment.Items(j).ItemDescriptions(l).SequenceNumber = (l + 1)
                                                                        If Len(xmlNodeItem.InnerText.Trim()) > 200 Then
                                                                            objInPayment.Items(j).ItemDescriptions(l).Description5 = Mid(xmlNodeItem.InnerText.Trim(), 201, 50)
                                                                        End If
                                                                    End If
                                                                    If Len(objInPayment.Items(j).ItemDescriptions(l).Description6) <= 0 Then
                                                                        objInPayment.Items(j).ItemDescriptions(l).SequenceNumber = (l + 1)
                                                                        ' For a 260-character text, slots 1 to 5 get 50
                                                                        ' characters each, slot 6 gets characters 251 to
                                                                        ' 260, and slots 7 to 11 stay unset.
                                                                        If Len(xmlNodeItem.InnerText.Trim()) > 250 Then
                                                                            objInPayment.Items(j).ItemDescriptions(l).Description6 = Mid(xmlNodeItem.InnerText.Trim(), 251, 50)
                                                                        End If
                                                                    End If
                                                                    If Len(objInPayment.Items(j).ItemDescriptions(l).Description7) <= 0 Then
                                                                        objInPayment.Items(j).ItemDescriptions(l).SequenceNumber = (l + 1)
                                                                        If Len(xmlNodeItem.InnerText.Trim()) > 300 Then
                                                                            objInPayment.Items(j).ItemDescriptions(l).Description7 = Mid(xmlNodeItem.InnerText.Trim(), 301, 50)
                                                                        End If
                                                                    End If
                                                                    If Len(objInPayment.Items(j).ItemDescriptions(l).Description8) <= 0 Then
                                                                        objInPayment.Items(j).ItemDescriptions(l).SequenceNumber = (l + 1)
                                                                        If Len(xmlNodeItem.InnerText.Trim()) > 350 Then
                                                                            objInPayment.Items(j).ItemDescriptions(l).Description8 = Mid(xmlNodeItem.InnerText.Trim(), 351, 50)
                                                                        End If
                                                                    End If
                                                                    If Len(objInPayment.Items(j).ItemDescriptions(l).Description9) <= 0 Then
                                                                        objInPayment.Items(j).ItemDescriptions(l).SequenceNumber = (l + 1)
                                                                        If Len(xmlNodeItem.InnerText.Trim()) > 400 Then
                                                                            objInPayment.Items(j).ItemDescriptions(l).Description9 = Mid(xmlNodeItem.InnerText.Trim(), 401, 50)
                                                                        End If
                                                                    End If
                                                                    If Len(objInPayment.Items(j).ItemDescriptions(l).Description10) <= 0 Then
                                                                        objInPayment.Items(j).ItemDescriptions(l).SequenceNumber = (l + 1)
                                                                        If Len(xmlNodeItem.InnerText.Trim()) > 450 Then
                                                                            objInPayment.Items(j).ItemDescriptions(l).Description10 = Mid(xmlNodeItem.InnerText.Trim(), 451, 50)
                                                                        End If
                                                                    End If
                                                                    If Len(objInPayment.Items(j).ItemDescriptions(l).Description11) <= 0 Then
                                                                        objInPayment.Items(j).ItemDescriptions(l).SequenceNumber = (l + 1)
                                                                        If Len(xmlNodeItem.InnerText.Trim()) > 500 Then
                                                                            objInPayment.Items(j).ItemDescriptions(l).Description11 = Mid(xmlNodeItem.InnerText.Trim(), 501, 50)
                                                                        End If
                                                                    End If
                                                                    ' l advances once for each GoodsDescription, so each
                                                                    ' description's index and SequenceNumber follow the
                                                                    ' order of GoodsDescription elements within the
                                                                    ' Item.
                                                                    l = l + 1
                                                                ' ItemQuantity holds up to four kinds of quantity.
                                                                ' Each is parsed as a Double, and a repeated kind
                                                                ' keeps the later value.
                                                                Case "ItemQuantity"
                                                                    For Each xmlNodeQuan As XmlNode In xmlNode4_25
                                                                        Dim xmlNode4_26 As XmlNodeList = xmlNodeQuan.ChildNodes
                                                                        strNodeName = xmlNodeQuan.Name
                                                                        If strNodeName = "#text" Then
                                                                        Else
                                                                            Select Case strNodeName
                                                                                Case "HarmonizedSystemQuantity"
                                                                                    objInPayment.Items(j).ItemQuantity = Convert.ToDouble(xmlNodeQuan.InnerText.Trim())
                                                                                    ' Attributes(0) assumes unitCode is the first
                                                                                    ' attribute. If another attribute comes first, or
                                                                                    ' the element has no attributes at all, ItemUOM
                                                                                    ' stays unset. The same rule holds for every
                                                                                    ' Attributes(0) read in the quantity, pack, price,
                                                                                    ' CASC, engine and summary sections.
                                                                                    If xmlNodeQuan.Attributes.Count > 0 AndAlso xmlNodeQuan.Attributes(0).Name = "unitCode" Then
                                                                                        objInPayment.Items(j).ItemUOM = xmlNodeQuan.Attributes(0).Value
                                                                                    End If
                                                                                Case "TotalDutiableQuantity"
                                                                                    objInPayment.Items(j).TotalDutiableQuantity = Convert.ToDouble(xmlNodeQuan.InnerText.Trim())
                                                                                    If xmlNodeQuan.Attributes.Count > 0 AndAlso xmlNodeQuan.Attributes(0).Name = "unitCode" Then
                                                                                        objInPayment.Items(j).TotalDutiableUOM = xmlNodeQuan.Attributes(0).Value
                                                                                    End If
                                                                                Case "DutiableQuantity"
                                                                                    ' The dutiable quantity and its unit are separate
                                                                                    ' from the total dutiable ones above, and neither is
                                                                                    ' derived from the other.
                                                                                    objInPayment.Items(j).DutiableQuantity = Convert.ToDouble(xmlNodeQuan.InnerText.Trim())
                                                                                    If xmlNodeQuan.Attributes.Count > 0 AndAlso xmlNodeQuan.Attributes(0).Name = "unitCode" Then
                                                                                        objInPayment.Items(j).DutiableUOM = xmlNodeQuan.Attributes(0).Value
                                                                                    End If
                                                                                Case "AlcoholPercent"
                                                                                    ' AlcoholPercent has no unit attribute and is stored
                                                                                    ' as a Double, so "40.5" is accepted.
                                                                                    objInPayment.Items(j).AlcoholPercentQuantity = Convert.ToDouble(xmlNodeQuan.InnerText.Trim())
                                                                            End Select
                                                                        End If
                                                                    Next
                                                                Case "OriginCountry"
                                                                    ' The country is stored as trimmed text with no
                                                                    ' check against a code list.
                                                                    objInPayment.Items(j).CountryOrigin = xmlNodeItem.InnerText.Trim()
                                                                Case "TransactionValue"
                                                                    For Each xmlNodeTransValue As XmlNode In xmlNode4_25
                                                                        Dim xmlNode4_27 As XmlNodeList = xmlNodeTransValue.ChildNodes
                                                                        strNodeName = xmlNodeTransValue.Name
                                                                        ' A text node matches no Case here, so it is skipped
                                                                        ' without a separate #text test.
                                                                        Select Case strNodeName
                                                                            Case "ItemCIFFOBValue"
                                                                                ' ItemCIFFOBValue and LastSellingPriceValue are
                                                                                ' plain elements parsed directly, and no currency is
                                                                                ' read for them.
                                                                                objInPayment.Items(j).CIFFOBAmount = Convert.ToDouble(xmlNodeTransValue.InnerText.Trim())
                                                                            Case "LastSellingPriceValue"
                                                                                objInPayment.Items(j).LastSellingPriceAmount = Convert.ToDouble(xmlNodeTransValue.InnerText.Trim())
                                                                            ' UnitPriceValue is iterated directly, which walks
                                                                            ' the same child nodes as xmlNode4_27. The
                                                                            ' OptionalItemCharge case uses xmlNode4_27 for the
                                                                            ' same purpose.
                                                                            Case "UnitPriceValue"
                                                                                For Each xmlNodeTransValue2 As XmlNode In xmlNodeTransValue
                                                                                    Dim xmlNode6 As XmlNodeList = xmlNodeTransValue2.ChildNodes
                                                                                    strNodeName = xmlNodeTransValue2.Name
                                                                                    If strNodeName = "#text" Then
                                                                                    Else
                                                                                        Select Case strNodeName
                                                                                            Case "Amount"
                                                                                                ' The unit price amount has no empty check, so empty
                                                                                                ' text throws and ends the parse.
                                                                                                objInPayment.Items(j).UnitPriceAmount = Convert.ToDouble(xmlNodeTransValue2.InnerText.Trim())
                                                                                                If xmlNodeTransValue2.Attributes.Count > 0 AndAlso xmlNodeTransValue2.Attributes(0).Name = "currencyID" Then
                                                                                                    objInPayment.Items(j).UnitPriceCurrencyCode = xmlNodeTransValue2.Attributes(0).Value
                                                                                                End If
                                                                                            Case "ExchangeRate"
                                                                                                objInPayment.Items(j).UnitPriceExchangeRate = Convert.ToDouble(xmlNodeTransValue2.InnerText.Trim())
                                                                                        End Select
                                                                                    End If
                                                                                Next
                                                                            Case "OptionalItemCharge"
                                                                                For Each xmlNodeTransValue3 As XmlNode In xmlNode4_27
                                                                                    strNodeName = xmlNodeTransValue3.Name
                                                                                    If strNodeName = "#text" Then
                                                                                    Else
                                                                                        Select Case strNodeName
                                                                                            Case "Amount"
                                                                                                ' The optional charge follows the same
                                                                                                ' Amount-plus-currency rule as the unit price, with
                                                                                                ' the currency read only from the first attribute.
                                                                                                objInPayment.Items(j).OptionalItemChargeAmount = Convert.ToDouble(xmlNodeTransValue3.InnerText.Trim())
                                                                                                If xmlNodeTransValue3.Attributes.Count > 0 AndAlso xmlNodeTransValue3.Attributes(0).Name = "currencyID" Then
                                                                                                    objInPayment.Items(j).OptionalItemChargeCurrencyCode = xmlNodeTransValue3.Attributes(0).Value
                                                                                                End If
                                                                                            Case "ExchangeRate"
                                                                                                objInPayment.Items(j).OptionalItemChargeExchangeRate = Convert.ToDouble(xmlNodeTransValue3.InnerText.Trim())
                                                                                        End Select
                                                                                    End If
                                                                                Next
                                                                        End Select
                                                                    Next
                                                                Case "CASCProduct"
                                                                    ' Up to five CASCProduct elements are kept per item
                                                                    ' (k = 0 to 4), and the rest are skipped.
                                                                    If (k < 5) Then
                                                                        ' ItemCASCProducts(k) reaches the new entry because
                                                                        ' k is 0 at the start of each Item and rises once
                                                                        ' for each kept CASCProduct.
                                                                        objInPayment.Items(j).ItemCASCProducts.Add(New TradEPermit.UC.ItemCASCProduct())
                                                                        objInPayment.Items(j).ItemCASCProducts(k).JobNumber = strJobNumber
                                                                        objInPayment.Items(j).ItemCASCProducts(k).CRNumber = strCRNumber
                                                                        objInPayment.Items(j).ItemCASCProducts(k).UserID = strUserID
                                                                        objInPayment.Items(j).ItemCASCProducts(k).ItemNumber = (j + 1)
                                                                        objInPayment.Items(j).ItemCASCProducts(k).SequenceNumber = (k + 1)
                                                                        ' Every child of this CASCProduct writes to
                                                                        ' ItemCASCProducts(k). CASCProductCode,
                                                                        ' CASCProductQuantity, AdditionalCASCIdentification
                                                                        ' and EndUseDescription are its only recognised
                                                                        ' children.
                                                                        For Each xmlNodeCASCProduct As XmlNode In xmlNode4_25
                                                                            Dim xmlNode5 As XmlNodeList = xmlNodeCASCProduct.ChildNodes
                                                                            strNodeName = xmlNodeCASCProduct.Name
                                                                            If strNodeName = "#text" Then
                                                                            Else
                                                                                Select Case strNodeName
                                                                                    Case "CASCProductCode"
                                                                                        ' The product code is stored trimmed. The additional
                                                                                        ' entries copy whatever value this field holds when
                                                                                        ' they are read.
                                                                                        objInPayment.Items(j).ItemCASCProducts(k).CASCProductCode = xmlNodeCASCProduct.InnerText.Trim()
                                                                                    Case "CASCProductQuantity"
                                                                                        objInPayment.Items(j).ItemCASCProducts(k).CASCProductQuantity = Convert.ToDouble(xmlNodeCASCProduct.InnerText.Trim())
                                                                                        If xmlNodeCASCProduct.Attributes.Count > 0 AndAlso xmlNodeCASCProduct.Attributes(0).Name = "unitCode" Then
                                                                                            objInPayment.Items(j).ItemCASCProducts(k).CASCProductUOM = xmlNodeCASCProduct.Attributes(0).Value
                                                                                        End If
                                                                                    Case "AdditionalCASCIdentification"
                                                                                        ' Additional CASC identifications are counted in m.
                                                                                        ' m is reset for each CASC product and each item,
                                                                                        ' and identifications stop being added once m
                                                                                        ' reaches 50.
                                                                                        If m < 50 Then
                                                                                            ' One additional entry is added for each
                                                                                            ' AdditionalCASCIdentification element and then
                                                                                            ' filled by the loop below.
                                                                                            ' ItemCASCProductAdditionals(m) is the new entry
                                                                                            ' only while m equals the list's count before the
                                                                                            ' Add.
                                                                                            objInPayment.Items(j).ItemCASCProducts(k).ItemCASCProductAdditionals.Add(New TradEPermit.UC.ItemCASCProductAdditional())
                                                                                            ' The common fields are written before the #text
                                                                                            ' test, so they are set once for every child node,
                                                                                            ' text nodes included. An element with no child
                                                                                            ' nodes at all adds an entry with none of them set.
                                                                                            For Each xmlNodeCASCProdAdd As XmlNode In xmlNode5
                                                                                                Dim xmlNode6 As XmlNodeList = xmlNodeCASCProdAdd.ChildNodes
                                                                                                strNodeName = xmlNodeCASCProdAdd.Name
                                                                                                objInPayment.Items(j).ItemCASCProducts(k).ItemCASCProductAdditionals(m).JobNumber = strJobNumber
                                                                                                objInPayment.Items(j).ItemCASCProducts(k).ItemCASCProductAdditionals(m).CRNumber = strCRNumber
                                                                                                objInPayment.Items(j).ItemCASCProducts(k).ItemCASCProductAdditionals(m).UserID = strUserID
                                                                                                objInPayment.Items(j).ItemCASCProducts(k).ItemCASCProductAdditionals(m).ItemNumber = (j + 1)
                                                                                                ' SequenceNumber copies the parent CASC product's
                                                                                                ' number (k + 1), so an additional record is tied to
                                                                                                ' its parent by ItemNumber and SequenceNumber. For
                                                                                                ' the second CASC product of the third Item, the
                                                                                                ' third identification gets ItemNumber 3,
                                                                                                ' SequenceNumber 2 and AdditionalSequenceNumber 3.
                                                                                                objInPayment.Items(j).ItemCASCProducts(k).ItemCASCProductAdditionals(m).SequenceNumber = (k + 1)
                                                                                                objInPayment.Items(j).ItemCASCProducts(k).ItemCASCProductAdditionals(m).AdditionalSequenceNumber = (m + 1)
                                                                                                ' This copies the CASCProductCode read so far in
                                                                                                ' this CASCProduct. CASCProductCode therefore has to
                                                                                                ' come before AdditionalCASCIdentification in the
                                                                                                ' XML for the additional entries to carry it.
                                                                                                objInPayment.Items(j).ItemCASCProducts(k).ItemCASCProductAdditionals(m).CASCProductCode = objInPayment.Items(j).ItemCASCProducts(k).CASCProductCode.Trim()
                                                                                                If strNodeName = "#text" Then
                                                                                                Else
                                                                                                    Select Case strNodeName
                                                                                                        Case "CASCCodeOne"
                                                                                                            ' Each CASC code is stored as trimmed text, and a
                                                                                                            ' repeated code within one identification keeps the
                                                                                                            ' later value.
                                                                                                            objInPayment.Items(j).ItemCASCProducts(k).ItemCASCProductAdditionals(m).CASCCodeOne = xmlNodeCASCProdAdd.InnerText.Trim()
                                                                                                        Case "CASCCodeTwo"
                                                                                                            objInPayment.Items(j).ItemCASCProducts(k).ItemCASCProductAdditionals(m).CASCCodeTwo = xmlNodeCASCProdAdd.InnerText.Trim()
                                                                                                        Case "CASCCodeThree"
                                                                                                            objInPayment.Items(j).ItemCASCProducts(k).ItemCASCProductAdditionals(m).CASCCodeThree = xmlNodeCASCProdAdd.InnerText.Trim()
                                                                                                    End Select
                                                                                                End If
                                                                                            Next
                                                                                            ' m advances once for each
                                                                                            ' AdditionalCASCIdentification element, not for each
                                                                                            ' child, so the three codes of one element share one
                                                                                            ' entry.
                                                                                            m = m + 1
                                                                                        End If
                                                                                    Case "EndUseDescription"
                                                                                        ' The end use goes to the additional identification read
                                                                                        ' just before it, which is entry m - 1.
                                                                                        For Each xmlNodeCASCProdEnd As XmlNode In xmlNode5
                                                                                            strNodeName = xmlNodeCASCProdEnd.Name
                                                                                            ' The m > 0 test keeps an EndUseDescription that
                                                                                            ' comes before any identification from reading index
                                                                                            ' -1. Such an EndUseDescription is dropped.
                                                                                            If strNodeName.Equals("EndUseLine") AndAlso m > 0 Then
                                                                                                ' Only the first EndUseLine reaches
                                                                                                ' EndUseDescription1, and later lines find it set
                                                                                                ' and are ignored. A first line that is empty after
                                                                                                ' Trim leaves the field empty, so the next line can
                                                                                                ' still fill it.
                                                                                                If Len(objInPayment.Items(j).ItemCASCProducts(k).ItemCASCProductAdditionals(m - 1).EndUseDescription1) <= 0 Then
                                                                                                    objInPayment.Items(j).ItemCASCProducts(k).ItemCASCProductAdditionals(m - 1).EndUseDescription1 = xmlNodeCASCProdEnd.InnerText.Trim()
                                                                                                End If
                                                                                            End If
                                                                                        Next
                                                                                End Select
                                                                            End If
                                                                        Next
                                                                        ' m goes back to 0 after each kept CASCProduct, so
                                                                        ' the next product's additional entries start at
                                                                        ' index 0 in their own list.
                                                                        m = 0
                                                                        ' k advances once for each kept CASCProduct, which
                                                                        ' gives the next product SequenceNumber k + 1.
                                                                        k = k + 1
                                                                    End If
                                                                Case "BrandName"
                                                                    ' The brand and model are stored as trimmed text
                                                                    ' with no length cut.
                                                                    objInPayment.Items(j).BrandName = xmlNodeItem.InnerText.Trim()
                                                                Case "ModelDescription"
                                                                    objInPayment.Items(j).ModelDescription = xmlNodeItem.InnerText.Trim()
                                                                Case "DangerousGoodsIndicator"
                                                                    ' Only the exact lowercase text "true" sets the flag
                                                                    ' to "Y". "True", "1" or anything else leaves
                                                                    ' DangerousGoodsIndicator at whatever value it
                                                                    ' already had.
                                                                    If xmlNodeItem.InnerText.Trim() = "true" Then
                                                                        objInPayment.Items(j).DangerousGoodsIndicator = "Y"
                                                                    End If
                                                                Case "PackingDescription"
                                                                    For Each xmlNodePack As XmlNode In xmlNode4_25
                                                                        Dim xmlNode5 As XmlNodeList = xmlNodePack.ChildNodes
                                                                        strNodeName = xmlNodePack.Name
                                                                        If strNodeName = "#text" Then
                                                                        Else
                                                                            Select Case strNodeName
                                                                                Case "OuterPackQuantity"
                                                                                    ' All four pack quantities are parsed as Int32, so
                                                                                    ' fractional or empty text throws.
                                                                                    objInPayment.Items(j).OuterPackQuantity = Convert.ToInt32(xmlNodePack.InnerText.Trim())
                                                                                    If xmlNodePack.Attributes.Count > 0 AndAlso xmlNodePack.Attributes(0).Name = "unitCode" Then
                                                                                        objInPayment.Items(j).OuterPackUOM = xmlNodePack.Attributes(0).Value
                                                                                    End If
                                                                                Case "InPackQuantity"
                                                                                    ' Convert.ToInt32 accepts surrounding spaces and a
                                                                                    ' leading sign but no group separators, so "1,000"
                                                                                    ' throws. Values above 2147483647 throw an
                                                                                    ' OverflowException.
                                                                                    objInPayment.Items(j).InPackQuantity = Convert.ToInt32(xmlNodePack.InnerText.Trim())
                                                                                    If xmlNodePack.Attributes.Count > 0 AndAlso xmlNodePack.Attributes(0).Name = "unitCode" Then
                                                                                        objInPayment.Items(j).InPackUOM = xmlNodePack.Attributes(0).Value
                                                                                    End If
                                                                                Case "InnerPackQuantity"
                                                                                    objInPayment.Items(j).InnerPackQuantity = Convert.ToInt32(xmlNodePack.InnerText.Trim())
                                                                                    If xmlNodePack.Attributes.Count > 0 AndAlso xmlNodePack.Attributes(0).Name = "unitCode" Then
                                                                                        objInPayment.Items(j).InnerPackUOM = xmlNodePack.Attributes(0).Value
                                                                                    End If
                                                                                Case "InmostPackQuantity"
                                                                                    objInPayment.Items(j).InmostPackQuantity = Convert.ToInt32(xmlNodePack.InnerText.Trim())
                                                                                    If xmlNodePack.Attributes.Count > 0 AndAlso xmlNodePack.Attributes(0).Name = "unitCode" Then
                                                                                        objInPayment.Items(j).InmostPackUOM = xmlNodePack.Attributes(0).Value
                                                                                    End If
                                                                            End Select
                                                                        End If
                                                                    Next
                                                                Case "ShippingMarksInformation"
                                                                    ' Up to 31 ShippingMarksInformation elements are
                                                                    ' kept per item (c = 0 to 30). c advances once per
                                                                    ' ShippingMarksInformation element, not once per
                                                                    ' ShippingMarks child. Each such element is
                                                                    ' therefore expected to hold one ShippingMarks
                                                                    ' child, so that the index matches the entry just
                                                                    ' added.
                                                                    If (c < 31) Then
                                                                        For Each xmlNodeShipMark As XmlNode In xmlNode4_25
                                                                            strNodeName = xmlNodeShipMark.Name
                                                                            If strNodeName = "#text" Then
                                                                            Else
                                                                                Select Case strNodeName
                                                                                    Case "ShippingMarks"
                                                                                        objInPayment.Items(j).ItemMarksAndNumbers.Add(New TradEPermit.UC.ItemMarksAndNumbers())
                                                                                        objInPayment.Items(j).ItemMarksAndNumbers(c).JobNumber = strJobNumber
                                                                                        objInPayment.Items(j).ItemMarksAndNumbers(c).CRNumber = strCRNumber
                                                                                        objInPayment.Items(j).ItemMarksAndNumbers(c).UserID = strUserID
                                                                                        objInPayment.Items(j).ItemMarksAndNumbers(c).ItemNumber = (j + 1)
                                                                                        objInPayment.Items(j).ItemMarksAndNumbers(c).SequenceNumber = (c + 1)
                                                                                        ' MarksAndNumbers takes the whole trimmed text with
                                                                                        ' no length cut.
                                                                                        objInPayment.Items(j).ItemMarksAndNumbers(c).MarksAndNumbers = xmlNodeShipMark.InnerText.Trim()
                                                                                End Select
                                                                            End If
                                                                        Next
                                                                        c = c + 1
                                                                    End If
                                                                ' LotIdentification fills three plain Item fields,
                                                                ' and a repeated child keeps the later value.
                                                                Case "LotIdentification"
                                                                    For Each xmlNodeLot As XmlNode In xmlNode4_25
                                                                        strNodeName = xmlNodeLot.Name
                                                                        ' A text node matches no Case, so it is skipped
                                                                        ' without a separate #text test.
                                                                        Select Case strNodeName
                                                                            Case "CurrentLotNumber"
                                                                                objInPayment.Items(j).CurrentLotNumber = xmlNodeLot.InnerText.Trim()
                                                                            Case "PreviousLotNumber"
                                                                                objInPayment.Items(j).PreviousLotNumber = xmlNodeLot.InnerText.Trim()
                                                                            Case "Marking"
                                                                                objInPayment.Items(j).Marking = xmlNodeLot.InnerText.Trim()
                                                                        End Select
                                                                    Next
                                                                Case "InHAWBHUCRHBLNumber"
                                                                    ' Both house bill numbers are stored as trimmed
                                                                    ' text, each in its own field.
                                                                    objInPayment.Items(j).InHAWBHUCRHBLNumber = xmlNodeItem.InnerText.Trim()
                                                                Case "OutHAWBHUCRHBLNumber"
                                                                    objInPayment.Items(j).OutHAWBHUCRHBLNumber = xmlNodeItem.InnerText.Trim()
                                                                Case "ItemInvoiceNumber"
                                                                    ' The item's invoice number is stored as text and is
                                                                    ' not checked against the InvoiceNumber values read
                                                                    ' in the Invoice sections.
                                                                    objInPayment.Items(j).ItemInvoiceNumber = xmlNodeItem.InnerText.Trim()
                                                                ' MotorVehicle fills the engine capacity, its unit
                                                                ' and the original registration date on the Item
                                                                ' itself.
                                                                Case "MotorVehicle"
                                                                    For Each xmlNodeMItem As XmlNode In xmlNode4_25
                                                                        Dim xmlNode5 As XmlNodeList = xmlNodeMItem.ChildNodes
                                                                        strNodeName = xmlNodeMItem.Name
                                                                        If strNodeName = "#text" Then
                                                                        Else
                                                                            Select Case strNodeName
                                                                                Case "EngineCapacity"
                                                                                    ' The capacity is a Double, so "1.6" is accepted,
                                                                                    ' and its unit is read from the first attribute
                                                                                    ' only.
                                                                                    objInPayment.Items(j).EngineCapacityValue = Convert.ToDouble(xmlNodeMItem.InnerText.Trim())
                                                                                    If xmlNodeMItem.Attributes.Count > 0 AndAlso xmlNodeMItem.Attributes(0).Name = "unitCode" Then
                                                                                        objInPayment.Items(j).EngineCapacityCode = xmlNodeMItem.Attributes(0).Value
                                                                                    End If
                                                                                Case "OriginalRegistrationDate"
                                                                                    ' The registration date follows the same yyyyMMdd
                                                                                    ' rule and throws on short or invalid text.
                                                                                    objInPayment.Items(j).OriginalRegistrationDate = New Date(Convert.ToInt32(xmlNodeMItem.InnerText.Trim().Substring(0, 4)), Convert.ToInt32(xmlNodeMItem.InnerText.Trim().Substring(4, 2)), Convert.ToInt32(xmlNodeMItem.InnerText.Trim().Substring(6, 2)))
                                                                            End Select
                                                                        End If
                                                                    Next
                                                                ' Tariff groups the preferential code and three rate
                                                                ' blocks. ExciseDuty, CustomsDuty and OtherTax each
                                                                ' read DutyRate, DutyRateUnit and DutyAmount into
                                                                ' their own Item fields.
                                                                Case "Tariff"
                                                                    For Each xmlNodeTariff As XmlNode In xmlNode4_25
                                                                        Dim xmlNode5_1866 As XmlNodeList = xmlNodeTariff.ChildNodes
                                                                        strNodeName = xmlNodeTariff.Name
                                                                        If strNodeName = "#text" Then
                                                                        Else
                                                                            Select Case strNodeName
                                                                                ' This Case string has to match the element name
                                                                                ' exactly as written here, spelling included, or the
                                                                                ' preferential code is skipped.
                                                                                Case "PerferentialCode"
                                                                                    objInPayment.Items(j).PreferentialCode = xmlNodeTariff.InnerText.Trim()
                                                                                Case "GoodsAndServicesTax"
                                                                                    For Each xmlNodeTariffGST As XmlNode In xmlNode5_1866
                                                                                        strNodeName = xmlNodeTariffGST.Name
                                                                                        If strNodeName = "#text" Then
                                                                                        Else
                                                                                            Select Case strNodeName
                                                                                                Case "GoodsAndServicesTaxPercent"
                                                                                                    ' The tax percent is parsed as an Int32, so a
                                                                                                    ' fractional percent such as "7.5" throws. The tax
                                                                                                    ' amount on the next Case is parsed as a Double and
                                                                                                    ' accepts fractions.
                                                                                                    objInPayment.Items(j).GoodsServicesTaxPercent = Convert.ToInt32(xmlNodeTariffGST.InnerText.Trim())
                                                                                                Case "GoodsAndServicesTaxAmount"
                                                                                                    ' The tax amount is stored as sent. Nothing here
                                                                                                    ' recomputes it from the percent and the item value.
                                                                                                    objInPayment.Items(j).GoodsServicesTaxAmount = Convert.ToDouble(xmlNodeTariffGST.InnerText.Trim())
                                                                                            End Select
                                                                                        End If
                                                                                    Next
                                                                                Case "ExciseDuty"
                                                                                    For Each xmlNodeTariffExcise As XmlNode In xmlNode5_1866
                                                                                        strNodeName = xmlNodeTariffExcise.Name
                                                                                        If strNodeName = "#text" Then
                                                                                        Else
                                                                                            Select Case strNodeName
                                                                                                Case "DutyRate"
                                                                                                    ' The rate and the amount are parsed independently,
                                                                                                    ' and neither is derived from the other.
                                                                                                    objInPayment.Items(j).ExciseDutyRateValue = Convert.ToDouble(xmlNodeTariffExcise.InnerText.Trim())
                                                                                                Case "DutyRateUnit"
                                                                                                    ' The rate unit is stored as text. Unlike the
                                                                                                    ' quantities, it comes from an element, not from a
                                                                                                    ' unitCode attribute.
                                                                                                    objInPayment.Items(j).ExciseDutyRateUOM = xmlNodeTariffExcise.InnerText.Trim()
                                                                                                Case "DutyAmount"
                                                                                                    objInPayment.Items(j).ExciseDutyRateAmount = Convert.ToDouble(xmlNodeTariffExcise.InnerText.Trim())
                                                                                            End Select
                                                                                        End If
                                                                                    Next
                                                                                Case "CustomsDuty"
                                                                                    For Each xmlNodeTariffCustom As XmlNode In xmlNode5_1866
                                                                                        strNodeName = xmlNodeTariffCustom.Name
                                                                                        If strNodeName = "#text" Then
                                                                                        Else
                                                                                            Select Case strNodeName
                                                                                                Case "DutyRate"
                                                                                                    ' The customs duty fields are separate from the
                                                                                                    ' excise ones even though the element names are the
                                                                                                    ' same. The enclosing Case decides which fields are
                                                                                                    ' written.
                                                                                                    objInPayment.Items(j).CustomsDutyRateValue = Convert.ToDouble(xmlNodeTariffCustom.InnerText.Trim())
                                                                                                Case "DutyRateUnit"
                                                                                                    objInPayment.Items(j).CustomsDutyRateUOM = xmlNodeTariffCustom.InnerText.Trim()
                                                                                                Case "DutyAmount"
                                                                                                    objInPayment.Items(j).CustomsDutyRateAmount = Convert.ToDouble(xmlNodeTariffCustom.InnerText.Trim())
                                                                                            End Select
                                                                                        End If
                                                                                    Next
                                                                                Case "OtherTax"
                                                                                    For Each xmlNodeTariffOther As XmlNode In xmlNode5_1866
                                                                                        strNodeName = xmlNodeTariffOther.Name
                                                                                        If strNodeName = "#text" Then
                                                                                        Else
                                                                                            Select Case strNodeName
                                                                                                Case "DutyRate"
                                                                                                    ' The other tax block follows the same three-field
                                                                                                    ' layout, and empty text in DutyRate or DutyAmount
                                                                                                    ' throws.
                                                                                                    objInPayment.Items(j).OtherTaxRateValue = Convert.ToDouble(xmlNodeTariffOther.InnerText.Trim())
                                                                                                Case "DutyRateUnit"
                                                                                                    objInPayment.Items(j).OtherTaxRateUOM = xmlNodeTariffOther.InnerText.Trim()
                                                                                                Case "DutyAmount"
                                                                                                    objInPayment.Items(j).OtherTaxAmount = Convert.ToDouble(xmlNodeTariffOther.InnerText.Trim())
                                                                                            End Select
                                                                                        End If
                                                                                    Next
                                                                            End Select
                                                                        End If
                                                                    Next
                                                                ' TariffRefund fills four refund amounts on the
                                                                ' Item, each as a Double. The refunds are not
                                                                ' compared with the duty amounts read under Tariff.
                                                                Case "TariffRefund"
                                                                    For Each xmlNodeRefund As XmlNode In xmlNode4_25
                                                                        strNodeName = xmlNodeRefund.Name
                                                                        If strNodeName = "#text" Then
                                                                        Else
                                                                            Select Case strNodeName
                                                                                Case "GoodsAndServicesTaxRefundAmount"
                                                                                    objInPayment.Items(j).GoodsServicesTaxRefundAmount = Convert.ToDouble(xmlNodeRefund.InnerText.Trim())
                                                                                Case "ExciseDutyRefundAmount"
                                                                                    objInPayment.Items(j).ExciseDutyRefundAmount = Convert.ToDouble(xmlNodeRefund.InnerText.Trim())
                                                                                Case "CustomsDutyRefundAmount"
                                                                                    objInPayment.Items(j).CustomsDutyRefundAmount = Convert.ToDouble(xmlNodeRefund.InnerText.Trim())
                                                                                Case "OtherTaxRefundAmount"
                                                                                    objInPayment.Items(j).OtherTaxRefundAmount = Convert.ToDouble(xmlNodeRefund.InnerText.Trim())
                                                                            End Select
                                                                        End If
                                                                    Next
                                                            End Select
                                                        End If
                                                    Next
                                                    ' The per-item counters go back to 0 so that each
                                                    ' item's descriptions, CASC products, additionals
                                                    ' and shipping marks index their own lists from 0.
                                                    ' Without this reset the second item would index
                                                    ' past the end of its new lists.
                                                    k = 0
                                                    m = 0
                                                    c = 0
                                                    l = 0
                                                    ' j advances only for items that were kept, so
                                                    ' Items(j) always refers to the item just added.
                                                    j = j + 1
                                                End If

                                            ' Summary fills the single objInPayment.Summary
                                            ' object. Its totals are stored as sent, and nothing
                                            ' here adds up the item values to compare with them.
                                            Case "Summary"
                                                For Each xmlNodeSummary As XmlNode In xmlNode3
                                                    Dim xmlNode4_57 As XmlNodeList = xmlNodeSummary.ChildNodes
                                                    strNodeName = xmlNodeSummary.Name
                                                    If strNodeName = "#text" Then
                                                    Else
                                                        Select Case strNodeName
                                                            Case "NumberOfItems"
                                                                ' NumberOfItems is stored as sent and is not
                                                                ' compared with the number of Item elements read.
                                                                ' Items beyond 50 are dropped while this count is
                                                                ' kept unchanged.
                                                                objInPayment.Summary.NumberOfItems = Convert.ToInt32(xmlNodeSummary.InnerText.Trim())
                                                            Case "TotalCIFFOBValue"
                                                                ' The total value is a Double, so fractional amounts
                                                                ' are accepted. Empty text throws.
                                                                objInPayment.Summary.TotalCIFFOBAmount = Convert.ToDouble(xmlNodeSummary.InnerText.Trim())
                                                            Case "TotalOuterPack"
                                                                ' TotalOuterPackValue is parsed as a Double, while
                                                                ' the item pack quantities are parsed as Int32.
                                                                objInPayment.Summary.TotalOuterPackValue = Convert.ToDouble(xmlNodeSummary.InnerText.Trim())
                                                                ' As with the item quantities, the unit is read only
                                                                ' from the first attribute, and an element without
                                                                ' attributes leaves it unset.
                                                                If xmlNodeSummary.Attributes.Count > 0 AndAlso xmlNodeSummary.Attributes(0).Name = "unitCode" Then
                                                                    objInPayment.Summary.TotalOuterPackUOM = xmlNodeSummary.Attributes(0).Value
                                                                End If
                                                            Case "TotalGrossWeight"
                                                                objInPayment.Summary.TotalGrossWeightValue = Convert.ToDouble(xmlNodeSummary.InnerText.Trim())
                                                                If xmlNodeSummary.Attributes.Count > 0 AndAlso xmlNodeSummary.Attributes(0).Name = "unitCode" Then
                                                                    objInPayment.Summary.TotalGrossWeightUOM = xmlNodeSummary.Attributes(0).Value
                                                                End If
                                                            ' TotalTariff and TotalTariffRefund are groups whose
                                                            ' children fill separate Summary totals, and an
                                                            ' unknown child is ignored.
                                                            Case "TotalTariff"
                                                                For Each xmlNModeSum As XmlNode In xmlNode4_57
                                                                    strNodeName = xmlNModeSum.Name
                                                                    If strNodeName = "#text" Then
                                                                    Else
                                                                        Select Case strNodeName
                                                                            Case "TotalGoodsAndServicesTaxAmount"
                                                                                objInPayment.Summary.TotalGoodsServicesTaxAmount = Convert.ToDouble(xmlNModeSum.InnerText.Trim())
                                                                            Case "TotalExciseDutyAmount"
                                                                                objInPayment.Summary.TotalExciseDutyAmount = Convert.ToDouble(xmlNModeSum.InnerText.Trim())
                                                                            Case "TotalCustomsDutyAmount"
                                                                                objInPayment.Summary.TotalCustomsDutyAmount = Convert.ToDouble(xmlNModeSum.InnerText.Trim())
                                                                            Case "TotalAmountPayable"
                                                                                ' TotalAmountPayable is stored as sent and is not
                                                                                ' checked against the four tax totals beside it.
                                                                                objInPayment.Summary.TotalAmountPayable = Convert.ToDouble(xmlNModeSum.InnerText.Trim())
                                                                            Case "TotalOtherTaxAmount"
                                                                                objInPayment.Summary.TotalOtherTaxAmount = Convert.ToDouble(xmlNModeSum.InnerText.Trim())
                                                                        End Select
                                                                    End If
                                                                Next
                                                            Case "TotalTariffRefund"
                                                                For Each xmlnodeTariffRef As XmlNode In xmlNode4_57
                                                                    strNodeName = xmlnodeTariffRef.Name
                                                                    If strNodeName = "#text" Then
                                                                    Else
                                                                        Select Case strNodeName
                                                                            Case "TotalGoodsAndServicesTaxRefundAmount"
                                                                                ' Each refund total goes to its own Summary field,
                                                                                ' and a repeated element keeps the later value.
                                                                                objInPayment.Summary.TotalGoodsServicesTaxRefundAmount = Convert.ToDouble(xmlnodeTariffRef.InnerText.Trim())
                                                                            Case "TotalExciseDutyRefundAmount"
                                                                                objInPayment.Summary.TotalExciseDutyRefundAmount = Convert.ToDouble(xmlnodeTariffRef.InnerText.Trim())
                                                                            Case "TotalCustomsDutyRefundAmount"
                                                                                objInPayment.Summary.TotalCustomsDutyRefundAmount = Convert.ToDouble(xmlnodeTariffRef.InnerText.Trim())
                                                                            Case "TotalOtherTaxRefundAmount"
                                                                                objInPayment.Summary.TotalOtherTaxRefundAmount = Convert.ToDouble(xmlnodeTariffRef.InnerText.Trim())
                                                                        End Select
                                                                    End If
                                                                Next

                                                        End Select

                                                    End If
                                                Next
                                        End Select
                                    End If
                                Next
                        End Select
                    End If

                End If
                ' i is shared by the Header procedure codes, Cargo transport equipment and
                ' Transport sections. It is reset after each of them and again after each
                ' top-level node, so the next section starts indexing at 0.
                i = 0
                p = 0
            Next

            ' These fixed values are applied after parsing and replace whatever the XML put
            ' into MessageType, DeclarantID and the message fields. Changing them here changes
            ' every permit saved by this method, whatever the incoming CommonAccessReference
            ' said.
            objInPayment.Header.MessageType = "IPTDEC"
            ' The recipient ID passed by the caller always becomes the DeclarantID, whatever
            ' the XML contained.
            objInPayment.Header.DeclarantID = strRecipientID
            ' The caller's permit ID becomes the received interchange number, whether or not
            ' it is empty.
            objInPayment.TradeNetMessage.ReceivedInterchangeNumber = strPermitId

            ' VB treats Nothing as equal to "" in this comparison. So TaskID is set only when
            ' a real permit ID was passed in, whereas ReceivedInterchangeNumber above takes
            ' strPermitId either way.
            If strPermitId <> "" Then
                ' When strPermitId is empty, TaskID is left untouched and keeps whatever value
                ' objInPayment held before the call.
                objInPayment.TradeNetMessage.TaskID = "API"
            End If
            objInPayment.TradeNetMessage.MessageType = "IPTDEC"
            ' Every permit saved by this method starts with status "I", and print is off.
            objInPayment.TradeNetMessage.MessageStatus = "I"
            ' The creation time is the local clock at the moment of saving, not the
            ' SubmissionDatetime read from the XML.
            objInPayment.TradeNetMessage.DateCreated = Date.Now
            ' If xmlBase2 is empty or holds no InPayment element, the loop does nothing. These
            ' fixed values are still set, Save is still called and the method returns True.
            objInPayment.TradeNetMessage.PermitPrintIndicator = False
            ' Save runs only after the whole XML has been read, so a parse failure anywhere
            ' means nothing is saved. It also runs before the audit write, so an audit entry
            ' exists only for a saved permit.
            objInPayment.Save()


            ' The audit entry is written through a new Reports instance created for this call
            ' only.
            Dim objReports As New CalnoRix.Reports.Reports
            ' For a job number J1 the audit text reads "Save Document References : J1/IPTDEC".
            ' The entry is written only after Save has returned.
            objReports.Write_Audit_Trail(strCRNumber, strUserID, "CreateDeclaration - New", "Save Document References : " & strJobNumber + "/" + "IPTDEC")
            ' The reference is dropped right after its single write. No other statement uses this
            ' instance.
            objReports = Nothing


            ' This is the only place the result becomes True. Any exception above skips it, so
            ' the function returns False even when the failure comes from the audit write
            ' after Save has already stored the permit.
            saveInPayment = True
        Catch ex As Exception
            ' strNodeName is overwritten at every nesting level, so Field names the innermost
            ' element reached before the exception. For example, a bad number under any charge
            ' gives "JobNumber:J1; Field:Amount; Error: ...". On success vstrErrorMessage
            ' keeps whatever value the caller passed in.
            vstrErrorMessage = "JobNumber:" + strJobNumber + "; Field:" + strNodeName + "; Error: " + ex.Message
        End Try
    End Function

End Class
