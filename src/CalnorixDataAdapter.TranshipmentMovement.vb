Imports System.Xml
Imports CalnoRix.Reports
Imports TradEPermit.UC

Partial Public Class CalnorixDataAdapter
    ''' <summary>
    ''' Fills objTranshipmentMovement in place from the element list, saves it and writes one
    ''' audit entry. Returns True only when parsing, Save and the audit write all finish. Any
    ''' exception stops the work at that point and returns False with vstrErrorMessage set. The
    ''' object keeps every field and child record filled before the failure, and Save is not
    ''' reached if parsing failed. strJobNumber, strCRNumber and strUserID are stamped onto
    ''' every child record created below. strRecipientID always ends up as Header.DeclarantID.
    ''' </summary>
    Private Function saveTranshipmentMovement(ByRef objTranshipmentMovement As TradEPermit.UC.TranshipmentMovement, _
                                    ByVal strPermitId As String, _
                                    ByVal strUserID As String, _
                                    ByVal strJobNumber As String, _
                                    ByVal strCRNumber As String, _
                                    ByVal strRecipientID As String, _
                                    ByVal xmlBase2 As XmlNodeList, _
                                    ByRef vstrErrorMessage As String) As Boolean

        ' Declared outside the Try so the Catch block can put the name of the element being
        ' read into the error text. Every loop below writes its current node name here before
        ' acting on it, which is what lets the reported field point at the element that
        ' failed.
        Dim strName As String = Nothing

        ' One Try covers parsing, saving and auditing. The first malformed value stops the
        ' whole declaration instead of skipping that field: a non-numeric quantity or a date
        ' text shorter than its fixed layout.
        Try
            ' Each counter below serves as the index of the entry last added to one collection
            ' and, plus one, as that entry's SequenceNumber. Indexing by counter instead of
            ' Count - 1 lines up only while the collection is empty when this method starts
            ' and each Add is matched by exactly one increment.
            Dim intItemLICount As Integer = 0
            ' Index into Transports for the leg being filled. Each InwardTransport or
            ' OutwardTransport element adds one entry and advances this counter once all of that
            ' leg's children are read. An inward leg followed by an outward leg therefore fills
            ' indexes 0 and 1. The counter returns to 0 after each Transport section.
            Dim intItemCPCount As Integer = 0
            ' Index of the HeaderCustomsProcedureCodes entry being filled inside the current
            ' Header. It moves on by one after each CustomsProcedureCodeInformation element and
            ' returns to 0 after the Header section. Its value plus one also serves as that
            ' procedure code's SequenceNumber.
            Dim intCPCount As Integer = 0
            ' Used for two separate jobs inside the Header. It numbers FreeText remarks, and it
            ' indexes processing codes within the current procedure code. Each user puts it back
            ' to 0 when it finishes. That reset keeps the two uses apart when Remarks and
            ' procedure code blocks follow one another.
            Dim intCPCPCount As Integer = 0
            ' Position of the next ItemDescription within the current item. It goes up once per
            ' GoodsDescription element and is cleared when the item is finished. The next item's
            ' first description is therefore added at index 0 with SequenceNumber 1.
            Dim intItemCMCount As Integer = 0
            ' Position of the item being filled in Items, and also the number of items stored so
            ' far. The Item section compares it with the cap of 50. Nothing in the loop clears it,
            ' so the cap covers every TranshipmentMovement node in the list together.
            Dim intCommoCount As Integer = 0
            ' Position of the CASC product being filled within the current item. It is compared
            ' with the per-item limit of five. It is cleared when the item finishes, so each item
            ' can hold up to five products of its own.
            Dim intCASCGenCount As Integer = 0
            ' Position of the additional identification being filled under the current CASC
            ' product. It is compared with a limit of 50 and cleared after each product and after
            ' each item. It also tells EndUseDescription which entry was added most recently.
            Dim intCASCAddiCount As Integer = 0
            ' Position of the next ItemMarksAndNumbers entry within the current item. It goes up
            ' once per ShippingMarks element, so marks are numbered 1, 2, 3 inside each item and
            ' start again for the next one.
            Dim intMMCount As Integer = 0
            ' Number of supporting documents stored so far in the whole call. It is never cleared.
            ' That is what makes its cap of ten apply to all TranshipmentMovement nodes together,
            ' and what keeps SequenceNumber values unique across them.
            Dim intDocRefCount As Integer = 0
            ' A single variable serves every party. Each party Case assigns a new instance before
            ' filling it and appends it at the end. A party already in Parties is therefore never
            ' changed by a later block, even though the variable is reused.
            Dim objParty As TradEPermit.UC.Party
            ' Starts at 1, unlike the other counters. Combined with the < 5 test in the Licence
            ' section, it admits the first four Licence elements and drops the fifth and any later
            ' ones, whichever TranshipmentMovement node they sit in.
            Dim intLiceCount As Integer = 1

            'start loop the node
            For Each node As XmlNode In xmlBase2

                ' Child list of the top-level node. It is walked only when the node is a
                ' TranshipmentMovement element. For any other node it is fetched and then left
                ' unused.
                Dim childNode As XmlNodeList = node.ChildNodes

                ' Only top-level nodes named TranshipmentMovement are read. Any other node in
                ' xmlBase2 is passed over without error, so an empty or mismatched list still
                ' reaches Save with only the fixed fields set after the loop.
                If node.Name.Length > 0 Then
                    ' The top-level name serves as the reported field until the first child name
                    ' replaces it. An exception raised before any child is read therefore names
                    ' the node itself in the error text.
                    strName = node.Name
                    ' Text content arrives as nodes named #text. The name checks at each level
                    ' skip them, so only elements reach the Select Case blocks, and text never
                    ' becomes the reported field.
                    If strName <> "#text" Then
                        ' A Select with a single Case. TranshipmentMovement is the only top-level
                        ' element name this method reads, and every other name leaves the loop
                        ' body with nothing to do.
                        Select Case strName
                            ' Each matching node is read into the same objTranshipmentMovement.
                            ' With two such nodes in the list, single-valued Header fields end up
                            ' with the later node's values, while Parties, Items and
                            ' SupportingDocRefs collect the entries of both nodes in document
                            ' order.
                            Case "TranshipmentMovement"
                                ' Children of TranshipmentMovement are dispatched by element
                                ' name. An unknown or misspelt section name matches no Case
                                ' and is dropped silently instead of failing the parse.
                                For Each childNode_L1 As XmlNode In childNode
                                    '1 loop for each sub child node
                                    Dim childNodes_L2 As XmlNodeList = childNode_L1.ChildNodes

                                    ' The section name is recorded before its own loop starts. It
                                    ' stays the reported field until one of the section's children
                                    ' is read, so an error raised directly at section level names
                                    ' the section.
                                    strName = childNode_L1.Name
                                    If strName <> "#text" Then
                                        ' Sections are matched by exact, case-sensitive element
                                        ' name and may come in any order. A section that appears
                                        ' more than once is processed again each time, with the
                                        ' effects each Case describes for repeated elements.
                                        Select Case strName
                                            ' The Header section fills the single-valued Header
                                            ' fields, the header remarks and the customs procedure
                                            ' codes. Single-valued fields keep the last value in
                                            ' document order, and remarks and procedure codes are
                                            ' appended.
                                            Case "Header"
                                                ' Walks the direct children of Header one at a time.
                                                ' Deeper levels, such as the UCR parts or the
                                                ' processing codes, are read by the nested loops
                                                ' inside the matching Case.
                                                For Each childNode_L3 As XmlNode In childNodes_L2
                                                    '2 loop for each sub child node
                                                    Dim childNodes_L4 As XmlNodeList = childNode_L3.ChildNodes

                                                    ' Recorded before any test is made. For a moment,
                                                    ' even a text node's name sits in strName, but the
                                                    ' next child element replaces it before any value is
                                                    ' read.
                                                    strName = childNode_L3.Name
                                                    ' Set for every Header child, before the Select. The
                                                    ' IssuingAuthorityID test below therefore always
                                                    ' sees strRecipientID, whatever order the Header
                                                    ' children arrive in.
                                                    objTranshipmentMovement.Header.DeclarantID = strRecipientID
                                                    ' Only nodes named #text are filtered at this point.
                                                    ' Comment or whitespace nodes pass this test but
                                                    ' match no Case below, so they are ignored all the
                                                    ' same.
                                                    If strName <> "#text" Then
                                                        ' Header children are dispatched by exact name.
                                                        ' Anything unmatched, such as an element from a
                                                        ' newer layout, is passed over without error and
                                                        ' leaves no trace on the object.
                                                        Select Case strName
                                                            ' A repeated MessageReference overwrites the earlier
                                                            ' one, so the last in document order is kept.
                                                            Case "MessageReference"
                                                                ' InnerText joins the text of all descendant nodes.
                                                                ' A MessageReference holding child elements would
                                                                ' therefore store their texts run together as one
                                                                ' trimmed string.
                                                                objTranshipmentMovement.Header.MessageReference = childNode_L3.InnerText.Trim
                                                            ' Each UCR part is optional. A part that is missing
                                                            ' from the document leaves its property at whatever
                                                            ' value the object held when the method began,
                                                            ' because nothing here clears it.
                                                            Case "UniqueReferenceNumber"
                                                                ' UCR parts are assigned straight from the text,
                                                                ' without the fixed-position parse used for
                                                                ' SubmissionDatetime. A repeated child keeps the
                                                                ' last value.
                                                                For Each childNode_L5c As XmlNode In childNodes_L4
                                                                    ' The UCR child name is recorded in the same way as
                                                                    ' at every other level, although none of the three
                                                                    ' assignments below converts its text.
                                                                    strName = childNode_L5c.Name
                                                                    If strName <> "#text" Then
                                                                        Select Case strName
                                                                            Case "ID"
                                                                                ' The UCR ID is copied as trimmed text with no
                                                                                ' format or length check.
                                                                                objTranshipmentMovement.Header.UCRID = childNode_L5c.InnerText.Trim
                                                                            Case "Date"
                                                                                ' UCRDate keeps the raw trimmed text with no layout
                                                                                ' check. The submission and transport dates, by
                                                                                ' contrast, are parsed by position into DateTime
                                                                                ' values.
                                                                                objTranshipmentMovement.Header.UCRDate = childNode_L5c.InnerText.Trim
                                                                            Case "SequenceNumeric"
                                                                                ' The UCR sequence is also kept as text. A
                                                                                ' non-numeric value is accepted here without a
                                                                                ' FormatException, unlike the numeric sequence
                                                                                ' elements read in Cargo and Item.
                                                                                objTranshipmentMovement.Header.UCRSequence = childNode_L5c.InnerText.Trim
                                                                        End Select
                                                                    End If
                                                                Next
                                                            Case "IssuingAuthorityID"
                                                                ' IssuingAuthorityID is taken only when
                                                                ' strRecipientID is empty or Nothing (Len of Nothing
                                                                ' is 0). With a recipient ID passed in, this element
                                                                ' is read past and left unset.
                                                                If Len(objTranshipmentMovement.Header.DeclarantID) <= 0 Then objTranshipmentMovement.Header.IssuingAuthorityID = childNode_L3.InnerText.Trim
                                                            Case "CommonAccessReference"
                                                                ' Both message types read here are replaced with
                                                                ' TNPDEC once the loop ends, so this text does not
                                                                ' reach the saved permit. It does, however, become
                                                                ' strName, and thus the reported field, if a later
                                                                ' Header child fails.
                                                                objTranshipmentMovement.TradeNetMessage.MessageType = childNode_L3.InnerText.Trim
                                                                objTranshipmentMovement.Header.MessageType = childNode_L3.InnerText.Trim
                                                            Case "DeclarationType"
                                                                ' DeclarationType is read unconditionally and
                                                                ' overwrites any earlier value. It never clears an
                                                                ' ApplicationType that was stored before it in
                                                                ' document order.
                                                                objTranshipmentMovement.Header.DeclarationType = childNode_L3.InnerText.Trim
                                                            Case "ApplicationType"
                                                                ' Kept only while Header.DeclarationType is still
                                                                ' empty. The outcome depends on element order: a
                                                                ' DeclarationType read first suppresses
                                                                ' ApplicationType, while one that comes afterwards
                                                                ' leaves both set.
                                                                If Len(objTranshipmentMovement.Header.DeclarationType) <= 0 Then objTranshipmentMovement.Header.ApplicationType = childNode_L3.InnerText.Trim
                                                            Case "DeclarationIndicator"
                                                                ' Convert.ToBoolean accepts True or False in any
                                                                ' letter case. Text such as 1, 0, Y or an empty
                                                                ' element throws FormatException and fails the whole
                                                                ' parse with Field:DeclarationIndicator.
                                                                objTranshipmentMovement.Header.DeclarationIndicator = Convert.ToBoolean(childNode_L3.InnerText.Trim)
                                                            Case "PreviousPermitNumber"
                                                                ' The previous permit number is copied as trimmed
                                                                ' text. Nothing here checks its format or looks it
                                                                ' up.
                                                                objTranshipmentMovement.Header.PreviousPermitNumber = childNode_L3.InnerText.Trim
                                                            ' A Remarks element may hold several FreeText
                                                            ' children, and each becomes its own HeaderRemarks
                                                            ' entry. Several Remarks elements add to the same
                                                            ' collection, and each one numbers its own remarks
                                                            ' from 1.
                                                            Case "Remarks"
                                                                'Loop sub children. (1 sub child) 
                                                                For Each GrandChild As XmlNode In childNodes_L4
                                                                    ' Remarks children are compared directly with
                                                                    ' FreeText. Text nodes and any other element names
                                                                    ' fall through without a separate #text test.
                                                                    strName = GrandChild.Name
                                                                    If strName = "FreeText" Then
                                                                        ' Each FreeText adds one remark, addressed through
                                                                        ' Count - 1 so it does not depend on any counter.
                                                                        ' Other child names under Remarks are skipped.
                                                                        objTranshipmentMovement.HeaderRemarks.Add(New TradEPermit.UC.HeaderRemarks)
                                                                        ' The remark is stamped with the same job, CR and
                                                                        ' user values that every other child record in this
                                                                        ' method receives.
                                                                        objTranshipmentMovement.HeaderRemarks(objTranshipmentMovement.HeaderRemarks.Count - 1).JobNumber = strJobNumber
                                                                        objTranshipmentMovement.HeaderRemarks(objTranshipmentMovement.HeaderRemarks.Count - 1).CRNumber = strCRNumber
                                                                        objTranshipmentMovement.HeaderRemarks(objTranshipmentMovement.HeaderRemarks.Count - 1).UserID = strUserID
                                                                        ' The trimmed InnerText is stored whole, with no
                                                                        ' length cut, unlike item descriptions and party
                                                                        ' names.
                                                                        objTranshipmentMovement.HeaderRemarks(objTranshipmentMovement.HeaderRemarks.Count - 1).Remarks = GrandChild.InnerText.Trim
                                                                        ' Numbers the remarks 1, 2, 3 in document order
                                                                        ' within one Remarks element. The shared counter is
                                                                        ' cleared again once the loop ends.
                                                                        objTranshipmentMovement.HeaderRemarks(objTranshipmentMovement.HeaderRemarks.Count - 1).SequenceNumber = intCPCPCount + 1
                                                                        ' The advance happens only after the remark is
                                                                        ' filled, so the next FreeText in this Remarks
                                                                        ' element gets the next number.
                                                                        intCPCPCount = intCPCPCount + 1
                                                                    End If
                                                                Next
                                                                ' Cleared so the next Remarks element, or the next
                                                                ' procedure code block, starts from 0. Remarks
                                                                ' already added keep the numbers they were given.
                                                                intCPCPCount = 0
                                                            Case "AdditionalRecipientID"
                                                                ' Up to three AdditionalRecipientID values fill the
                                                                ' first empty slot in order, and a fourth or later
                                                                ' is dropped without error. An empty element leaves
                                                                ' its slot open for the next one. A slot that
                                                                ' already holds text when the method starts is not
                                                                ' overwritten.
                                                                If Len(objTranshipmentMovement.Header.AdditionalRecipientID1) <= 0 Then
                                                                    ' Example: three elements with the texts A, an empty
                                                                    ' value and B fill slot 1 with A. The empty value
                                                                    ' then goes into slot 2, and B replaces it there
                                                                    ' because an empty slot still counts as open.
                                                                    objTranshipmentMovement.Header.AdditionalRecipientID1 = childNode_L3.InnerText.Trim
                                                                ElseIf Len(objTranshipmentMovement.Header.AdditionalRecipientID2) <= 0 Then
                                                                    ' The second slot is reached only when the first
                                                                    ' already holds text.
                                                                    objTranshipmentMovement.Header.AdditionalRecipientID2 = childNode_L3.InnerText.Trim
                                                                ElseIf Len(objTranshipmentMovement.Header.AdditionalRecipientID3) <= 0 Then
                                                                    ' A third value reaches this slot only when both
                                                                    ' earlier slots hold text. Once all three slots are
                                                                    ' filled, later elements match no branch and are
                                                                    ' dropped without error.
                                                                    objTranshipmentMovement.Header.AdditionalRecipientID3 = childNode_L3.InnerText.Trim
                                                                End If
                                                            Case "BankerGuaranteeCode"
                                                                ' The banker guarantee code is copied as trimmed
                                                                ' text. A repeated element overwrites the earlier
                                                                ' value.
                                                                objTranshipmentMovement.Header.BankerGuaranteeCode = childNode_L3.InnerText.Trim
                                                            Case "CustomsProcedureCodeInformation"
                                                                ' One procedure code entry is added per
                                                                ' CustomsProcedureCodeInformation element, before
                                                                ' its children are read. An information element with
                                                                ' no child elements still adds an entry, but its
                                                                ' JobNumber, CRNumber, UserID and SequenceNumber
                                                                ' stay unset, because those are written only inside
                                                                ' the child loop.
                                                                objTranshipmentMovement.HeaderCustomsProcedureCodes.Add(New TradEPermit.UC.HeaderCustomsProcedureCode)
                                                                ' Walks the children of one information element.
                                                                ' Every value is written into the entry just added
                                                                ' at position intCPCount, so all children of this
                                                                ' element describe the same procedure code.
                                                                For Each childNode_L5 As XmlNode In childNodes_L4
                                                                    '2 loop for each sub child node
                                                                    strName = childNode_L5.Name
                                                                    If strName <> "#text" Then
                                                                        ' The identifiers are written again for each child
                                                                        ' element, with the same values every time, so the
                                                                        ' entry ends up with them as long as it has at least
                                                                        ' one child element.
                                                                        objTranshipmentMovement.HeaderCustomsProcedureCodes(intCPCount).JobNumber = strJobNumber
                                                                        objTranshipmentMovement.HeaderCustomsProcedureCodes(intCPCount).CRNumber = strCRNumber
                                                                        objTranshipmentMovement.HeaderCustomsProcedureCodes(intCPCount).UserID = strUserID
                                                                        ' SequenceNumber is the position among the
                                                                        ' information elements in this Header, starting at
                                                                        ' 1. It is rewritten for every child, always with
                                                                        ' the same value.
                                                                        objTranshipmentMovement.HeaderCustomsProcedureCodes(intCPCount).SequenceNumber = intCPCount + 1
                                                                        ' Only CustomsProcedureCode and CPCProcessingCode
                                                                        ' are recognised here. Other child elements still
                                                                        ' trigger the identifier and sequence writes above
                                                                        ' but store nothing further.
                                                                        Select Case strName
                                                                            Case "CustomsProcedureCode"
                                                                                ' A repeated CustomsProcedureCode within one
                                                                                ' information element overwrites the earlier code,
                                                                                ' so the last one is kept.
                                                                                objTranshipmentMovement.HeaderCustomsProcedureCodes(intCPCount).CustomsProcedureCode = childNode_L5.InnerText.Trim
                                                                            Case "CPCProcessingCode"
                                                                                ' Each CPCProcessingCode adds its own processing
                                                                                ' code entry. intCPCPCount counts processing codes
                                                                                ' within this procedure code from 0 and serves as
                                                                                ' the index of the entry just added.
                                                                                objTranshipmentMovement.HeaderCustomsProcedureCodes(intCPCount).HeaderCustomsProcessingCodes.Add(New TradEPermit.UC.HeaderCustomsProcessingCode)
                                                                                ' The processing code is stamped with the same three
                                                                                ' identifiers as its parent procedure code.
                                                                                objTranshipmentMovement.HeaderCustomsProcedureCodes(intCPCount).HeaderCustomsProcessingCodes(intCPCPCount).JobNumber = strJobNumber
                                                                                objTranshipmentMovement.HeaderCustomsProcedureCodes(intCPCount).HeaderCustomsProcessingCodes(intCPCPCount).CRNumber = strCRNumber
                                                                                objTranshipmentMovement.HeaderCustomsProcedureCodes(intCPCount).HeaderCustomsProcessingCodes(intCPCPCount).UserID = strUserID
                                                                                ' Each processing code carries its parent's
                                                                                ' SequenceNumber, which ties it to that procedure
                                                                                ' code. It numbers itself within the parent through
                                                                                ' AdditionalSequenceNumber.
                                                                                objTranshipmentMovement.HeaderCustomsProcedureCodes(intCPCount).HeaderCustomsProcessingCodes(intCPCPCount).SequenceNumber = objTranshipmentMovement.HeaderCustomsProcedureCodes(intCPCount).SequenceNumber
                                                                                ' Example: the second CPCProcessingCode under the
                                                                                ' first procedure code takes SequenceNumber 1 from
                                                                                ' its parent and gets AdditionalSequenceNumber 2.
                                                                                objTranshipmentMovement.HeaderCustomsProcedureCodes(intCPCount).HeaderCustomsProcessingCodes(intCPCPCount).AdditionalSequenceNumber = intCPCPCount + 1
                                                                                ' Iterating an XmlNode directly walks its child
                                                                                ' nodes, here the up to three processing code
                                                                                ' elements inside CPCProcessingCode.
                                                                                For Each childNode_L6 As XmlNode In childNode_L5
                                                                                    '2 loop for each sub child node
                                                                                    strName = childNode_L6.Name
                                                                                    If strName <> "#text" Then
                                                                                        Select Case strName
                                                                                            Case "ProcessingCodeOne"
                                                                                                ' Each of the three processing codes is copied as
                                                                                                ' trimmed text. Any of them may be missing, and a
                                                                                                ' repeated one overwrites the earlier value.
                                                                                                objTranshipmentMovement.HeaderCustomsProcedureCodes(intCPCount).HeaderCustomsProcessingCodes(intCPCPCount).ProcessingCodeOne = childNode_L6.InnerText.Trim
                                                                                            Case "ProcessingCodeTwo"
                                                                                                objTranshipmentMovement.HeaderCustomsProcedureCodes(intCPCount).HeaderCustomsProcessingCodes(intCPCPCount).ProcessingCodeTwo = childNode_L6.InnerText.Trim
                                                                                            Case "ProcessingCodeThree"
                                                                                                objTranshipmentMovement.HeaderCustomsProcedureCodes(intCPCount).HeaderCustomsProcessingCodes(intCPCPCount).ProcessingCodeThree = childNode_L6.InnerText.Trim
                                                                                        End Select
                                                                                    End If
                                                                                Next
                                                                                ' Advanced after the processing code's children have
                                                                                ' been read, so the next CPCProcessingCode in this
                                                                                ' information element lands at the next index.
                                                                                intCPCPCount = intCPCPCount + 1
                                                                        End Select
                                                                    End If
                                                                Next
                                                                ' Moves to the next procedure code slot only after
                                                                ' every child of this information element has been
                                                                ' read. The counter is cleared after the Header
                                                                ' section; the processing-code counter restarts for
                                                                ' the next procedure code.
                                                                intCPCount = intCPCount + 1
                                                                intCPCPCount = 0
                                                            Case "SubmissionDatetime"
                                                                ' Expects at least 14 digits with no separators:
                                                                ' year(4), month(2), day(2), hour(2), minute(2),
                                                                ' second(2). Anything after the 14th character is
                                                                ' ignored. Shorter text throws
                                                                ' ArgumentOutOfRangeException from Substring.
                                                                ' Out-of-range parts such as month 13 or hour 24
                                                                ' throw from the DateTime constructor. The result is
                                                                ' marked as local time.
                                                                objTranshipmentMovement.Header.SubmissionDatetime = New DateTime(Convert.ToInt32(childNode_L3.InnerText.Trim.Substring(0, 4)), Convert.ToInt32(childNode_L3.InnerText.Trim.Substring(4, 2)), Convert.ToInt32(childNode_L3.InnerText.Trim.Substring(6, 2)), Convert.ToInt32(childNode_L3.InnerText.Trim.Substring(8, 2)), Convert.ToInt32(childNode_L3.InnerText.Trim.Substring(10, 2)), Convert.ToInt32(childNode_L3.InnerText.Trim.Substring(12, 2)), DateTimeKind.Local)
                                                        End Select
                                                    End If
                                                Next
                                                ' Clearing here makes a later Header section number
                                                ' its procedure codes from 1 again.
                                                intCPCount = 0
                                                ' Cleared together with intCPCount. The reset after
                                                ' each information element and after each Remarks
                                                ' block has normally left it at 0 already.
                                                intCPCPCount = 0
                                            ' Cargo fills the single Cargo object and adds one
                                            ' CargoTransportEquipment per accepted
                                            ' TransportEquipment element.
                                            Case "Cargo"
                                                For Each childNode_L3 As XmlNode In childNodes_L2
                                                    '2 loop for each sub child node
                                                    Dim childNodes_L4 As XmlNodeList = childNode_L3.ChildNodes

                                                    strName = childNode_L3.Name
                                                    If strName <> "#text" Then
                                                        ' Cargo children are dispatched by name. The
                                                        ' location blocks read their own children, while
                                                        ' CargoPackingType and RemovalStartDate use the
                                                        ' element's own text.
                                                        Select Case strName
                                                            Case "CargoPackingType"
                                                                ' A repeated CargoPackingType overwrites the earlier
                                                                ' value.
                                                                objTranshipmentMovement.Cargo.CargoPackingType = childNode_L3.InnerText.Trim
                                                            Case "ReleaseLocation"
                                                                ' Release and receipt locations each read a code and
                                                                ' a name. A repeated child keeps the last value.
                                                                For Each childNode_L5 As XmlNode In childNodes_L4
                                                                    '2 loop for each sub child node
                                                                    strName = childNode_L5.Name
                                                                    If strName <> "#text" Then
                                                                        Select Case strName
                                                                            Case "LocationCode"
                                                                                ' The code and the name are independent. A location
                                                                                ' that carries only one of them leaves the other
                                                                                ' property unchanged.
                                                                                objTranshipmentMovement.Cargo.ReleaseLocationCode = childNode_L5.InnerText.Trim
                                                                            Case "LocationName"
                                                                                ' The LocationName text is stored as one trimmed
                                                                                ' string. The element's children, if any, are not
                                                                                ' read separately.
                                                                                objTranshipmentMovement.Cargo.ReleaseLocationNameAddress = childNode_L5.InnerText.Trim
                                                                        End Select
                                                                    End If
                                                                Next
                                                            ' Same layout as the release location, but the
                                                            ' receipt code and name are filled.
                                                            Case "ReceiptLocation"
                                                                For Each childNode_L5 As XmlNode In childNodes_L4
                                                                    '2 loop for each sub child node
                                                                    strName = childNode_L5.Name
                                                                    If strName <> "#text" Then
                                                                        Select Case strName
                                                                            Case "LocationCode"
                                                                                ' The receipt LocationCode is copied as trimmed
                                                                                ' text. A repeated code overwrites the earlier one.
                                                                                objTranshipmentMovement.Cargo.ReceiptLocationCode = childNode_L5.InnerText.Trim
                                                                            Case "LocationName"
                                                                                objTranshipmentMovement.Cargo.ReceiptLocationNameAddress = childNode_L5.InnerText.Trim
                                                                        End Select
                                                                    End If
                                                                Next
                                                            ' StorageLocation reads only LocationCode. A
                                                            ' LocationName child matches no Case here and is
                                                            ' ignored, unlike the release and receipt locations.
                                                            Case "StorageLocation"
                                                                For Each childNode_L5 As XmlNode In childNodes_L4
                                                                    '2 loop for each sub child node
                                                                    strName = childNode_L5.Name
                                                                    If strName <> "#text" Then
                                                                        Select Case strName
                                                                            Case "LocationCode"
                                                                                ' A repeated LocationCode overwrites the earlier
                                                                                ' one, so the storage location keeps the last code
                                                                                ' in document order.
                                                                                objTranshipmentMovement.Cargo.StorageLocationCode = childNode_L5.InnerText.Trim
                                                                        End Select
                                                                    End If
                                                                Next
                                                            Case "TransportEquipment"
                                                                ' At most 99 TransportEquipment elements are stored
                                                                ' per Cargo section. From the 100th on, the element
                                                                ' is skipped whole and its children are never read.
                                                                ' The Add and the increment both sit inside this If,
                                                                ' which keeps the counter equal to the index of the
                                                                ' entry just added.
                                                                If intItemLICount < 99 Then
                                                                    ' The new equipment entry is added before its
                                                                    ' children are read. An element with no recognised
                                                                    ' children therefore still produces an entry, with
                                                                    ' only the identifiers and the default sequence set.
                                                                    objTranshipmentMovement.CargoTransportEquipments.Add(New TradEPermit.UC.CargoTransportEquipment)
                                                                    ' Every equipment entry carries the job, CR and user
                                                                    ' values passed to the method.
                                                                    objTranshipmentMovement.CargoTransportEquipments(intItemLICount).JobNumber = strJobNumber
                                                                    objTranshipmentMovement.CargoTransportEquipments(intItemLICount).CRNumber = strCRNumber
                                                                    objTranshipmentMovement.CargoTransportEquipments(intItemLICount).UserID = strUserID
                                                                    ' Default SequenceNumber is position + 1: the first
                                                                    ' equipment gets 1, the second 2. A SequenceNumeric
                                                                    ' child read below replaces it.
                                                                    objTranshipmentMovement.CargoTransportEquipments(intItemLICount).SequenceNumber = intItemLICount + 1
                                                                    ' Reads the equipment element's children in document
                                                                    ' order. Each field holds a single value, so the
                                                                    ' last occurrence of any child is the one kept.
                                                                    For Each childNode_L5 As XmlNode In childNodes_L4
                                                                        '2 loop for each sub child node
                                                                        Dim childNodes_L6 As XmlNodeList = childNode_L5.ChildNodes
                                                                        ' The child name is recorded first. A conversion
                                                                        ' failure then reports SequenceNumeric or
                                                                        ' EquipmentWeightMeasureNumeric as the field.
                                                                        strName = childNode_L5.Name
                                                                        If strName <> "#text" Then
                                                                            Select Case strName
                                                                                Case "SequenceNumeric"
                                                                                    ' Replaces the default position-based number with
                                                                                    ' the one in the document, so an entry's
                                                                                    ' SequenceNumber need not match its place in the
                                                                                    ' list. The text must be a whole number. Values such
                                                                                    ' as 3.0 or an empty element throw FormatException.
                                                                                    objTranshipmentMovement.CargoTransportEquipments(intItemLICount).SequenceNumber = Convert.ToInt32(childNode_L5.InnerText.Trim)
                                                                                Case "EquipmentID"
                                                                                    ' EquipmentID is copied as trimmed text with no
                                                                                    ' format check.
                                                                                    objTranshipmentMovement.CargoTransportEquipments(intItemLICount).EquipmentID = childNode_L5.InnerText.Trim
                                                                                Case "SizeTypeCode"
                                                                                    ' All three size and type fields are blanked first.
                                                                                    ' A repeated SizeTypeCode therefore replaces every
                                                                                    ' part, instead of mixing pieces of the old and new
                                                                                    ' values.
                                                                                    objTranshipmentMovement.CargoTransportEquipments(intItemLICount).SizeTypeCode = String.Empty
                                                                                    objTranshipmentMovement.CargoTransportEquipments(intItemLICount).SizeCode = String.Empty
                                                                                    objTranshipmentMovement.CargoTransportEquipments(intItemLICount).TypeCode = String.Empty
                                                                                    ' Splits the size-type text by position. Characters
                                                                                    ' 1 to 3 go to TypeCode and characters 4 to 8 to
                                                                                    ' SizeCode, while SizeTypeCode keeps the whole
                                                                                    ' trimmed text. Mid does not throw on short input. A
                                                                                    ' value ABCD gives TypeCode ABC and SizeCode D, and
                                                                                    ' a two-character value gives an empty SizeCode.
                                                                                    objTranshipmentMovement.CargoTransportEquipments(intItemLICount).TypeCode = Mid(childNode_L5.InnerText.Trim, 1, 3)
                                                                                    objTranshipmentMovement.CargoTransportEquipments(intItemLICount).SizeCode = Mid(childNode_L5.InnerText.Trim, 4, 5)
                                                                                    objTranshipmentMovement.CargoTransportEquipments(intItemLICount).SizeTypeCode = childNode_L5.InnerText.Trim
                                                                                Case "EquipmentWeightMeasureNumeric"
                                                                                    ' Parsed as Int32, so a weight written with decimals
                                                                                    ' such as 1250.5 throws FormatException instead of
                                                                                    ' being rounded.
                                                                                    objTranshipmentMovement.CargoTransportEquipments(intItemLICount).EquipmentWeightMeasureNumeric = Convert.ToInt32(childNode_L5.InnerText.Trim)
                                                                                ' The seal sits one level deeper. Only its SealID
                                                                                ' children are read.
                                                                                Case "TransportEquipmentSeal"
                                                                                    ' Walks the seal's children. With several SealID
                                                                                    ' elements the last one is kept, because the
                                                                                    ' equipment entry holds a single seal ID.
                                                                                    For Each childNode_L6 As XmlNode In childNodes_L6
                                                                                        strName = childNode_L6.Name
                                                                                        If strName <> "#text" Then
                                                                                            Select Case strName
                                                                                                Case "SealID"
                                                                                                    objTranshipmentMovement.CargoTransportEquipments(intItemLICount).TransportEquipmentSealID = childNode_L6.InnerText.Trim
                                                                                            End Select
                                                                                        End If
                                                                                    Next
                                                                            End Select
                                                                        End If
                                                                    Next
                                                                    ' Advanced only after all of the equipment's
                                                                    ' children are read, so every child above writes
                                                                    ' into the same entry.
                                                                    intItemLICount = intItemLICount + 1
                                                                End If
                                                            Case "RemovalStartDate"
                                                                ' Expects at least eight characters laid out as
                                                                ' year(4), month(2), day(2); any characters after
                                                                ' the eighth are ignored. The value gets
                                                                ' DateTimeKind.Unspecified, unlike
                                                                ' SubmissionDatetime, which is marked Local.
                                                                objTranshipmentMovement.Cargo.RemovalStartDate = New DateTime(Convert.ToInt32(childNode_L3.InnerText.Trim.Substring(0, 4)), Convert.ToInt32(childNode_L3.InnerText.Trim.Substring(4, 2)), Convert.ToInt32(childNode_L3.InnerText.Trim.Substring(6, 2)))
                                                        End Select
                                                    End If
                                                Next
                                                intItemLICount = 0
                                            ' Transport adds one Transport entry per inward or
                                            ' outward leg. Legs are added in document order, so an
                                            ' outward leg written first lands at index 0.
                                            Case "Transport"
                                                For Each childNode_L3 As XmlNode In childNodes_L2
                                                    '2 loop for each sub child node
                                                    Dim childNodes_L4 As XmlNodeList = childNode_L3.ChildNodes
                                                    strName = childNode_L3.Name
                                                    If strName <> "#text" Then
                                                        ' Only InwardTransport and OutwardTransport are
                                                        ' read. Other children of Transport are passed over.
                                                        Select Case strName
                                                            Case "InwardTransport"
                                                                ' Inward leg: Direction IN and SequenceNumber 1.
                                                                ' intItemCPCount indexes the entry just added and is
                                                                ' advanced once all of its children are read.
                                                                objTranshipmentMovement.Transports.Add(New TradEPermit.UC.Transport)
                                                                ' The inward leg receives the same three identifiers
                                                                ' as every other child record.
                                                                objTranshipmentMovement.Transports(intItemCPCount).JobNumber = strJobNumber
                                                                objTranshipmentMovement.Transports(intItemCPCount).CRNumber = strCRNumber
                                                                objTranshipmentMovement.Transports(intItemCPCount).UserID = strUserID
                                                                objTranshipmentMovement.Transports(intItemCPCount).Direction = "IN"
                                                                ' The inward leg is numbered 1 wherever it sits in
                                                                ' the document.
                                                                objTranshipmentMovement.Transports(intItemCPCount).SequenceNumber = 1
                                                                ' Children of the inward leg are read here: the
                                                                ' transport means, the arrival date and the loading
                                                                ' port. The inward leg takes nothing else.
                                                                For Each childNode_L5 As XmlNode In childNodes_L4
                                                                    '2 loop for each sub child node
                                                                    Dim childNodes_L6 As XmlNodeList = childNode_L5.ChildNodes
                                                                    strName = childNode_L5.Name
                                                                    If strName <> "#text" Then
                                                                        Select Case strName
                                                                            ' TransportMeans groups the mode details and the
                                                                            ' bill number, and both are read from its children.
                                                                            Case "TransportMeans"
                                                                                For Each childNode_L6 As XmlNode In childNodes_L6
                                                                                    '2 loop for each sub child node
                                                                                    Dim childNodes_L7 As XmlNodeList = childNode_L6.ChildNodes
                                                                                    strName = childNode_L6.Name
                                                                                    ' There is no #text check at this level, but a text
                                                                                    ' node matches no Case, so the effect is the same.
                                                                                    Select Case strName
                                                                                        ' TransportMode sits one level deeper again. Its
                                                                                        ' three children map to the mode code, the transport
                                                                                        ' ID and the vessel name.
                                                                                        Case "TransportMode"
                                                                                            For Each childNode_L7 As XmlNode In childNodes_L7
                                                                                                '2 loop for each sub child node
                                                                                                Dim childNodes_L8 As XmlNodeList = childNode_L7.ChildNodes
                                                                                                strName = childNode_L7.Name
                                                                                                If strName <> "#text" Then
                                                                                                    Select Case strName
                                                                                                        Case "ModeCode"
                                                                                                            ' ModeCode, ConveyanceReferenceNumber and
                                                                                                            ' TransportIdentifier fill the mode code, transport
                                                                                                            ' ID and vessel name of the current leg; a repeated
                                                                                                            ' child overwrites.
                                                                                                            objTranshipmentMovement.Transports(intItemCPCount).TransportModeCode = childNode_L7.InnerText.Trim
                                                                                                        Case "ConveyanceReferenceNumber"
                                                                                                            objTranshipmentMovement.Transports(intItemCPCount).TransportID = childNode_L7.InnerText.Trim
                                                                                                        Case "TransportIdentifier"
                                                                                                            objTranshipmentMovement.Transports(intItemCPCount).VesselName = childNode_L7.InnerText.Trim
                                                                                                    End Select
                                                                                                End If
                                                                                            Next
                                                                                        ' The master bill number sits directly under
                                                                                        ' TransportMeans, beside TransportMode rather than
                                                                                        ' inside it.
                                                                                        Case "MAWBOUCROBLNumber"
                                                                                            ' Read directly from TransportMeans, not from inside
                                                                                            ' TransportMode.
                                                                                            objTranshipmentMovement.Transports(intItemCPCount).MAWBOUCROBLNumber = childNode_L6.InnerText.Trim
                                                                                    End Select
                                                                                Next
                                                                            Case "ArrivalDate"
                                                                                ' Same fixed eight-character layout as
                                                                                ' RemovalStartDate. A text with dashes between the
                                                                                ' parts reads a dash into the month and day fields,
                                                                                ' so Convert.ToInt32 throws and the parse stops with
                                                                                ' Field:ArrivalDate.
                                                                                objTranshipmentMovement.Transports(intItemCPCount).ArrivalDate = New DateTime(Convert.ToInt32(childNode_L5.InnerText.Trim.Substring(0, 4)), Convert.ToInt32(childNode_L5.InnerText.Trim.Substring(4, 2)), Convert.ToInt32(childNode_L5.InnerText.Trim.Substring(6, 2)))
                                                                            Case "LoadingPort"
                                                                                ' LoadingPort is stored as trimmed text. A repeated
                                                                                ' element overwrites the earlier value.
                                                                                objTranshipmentMovement.Transports(intItemCPCount).LoadingPort = childNode_L5.InnerText.Trim
                                                                        End Select
                                                                    End If
                                                                Next
                                                                ' Advanced once the whole inward leg has been read,
                                                                ' so the next leg gets a fresh index.
                                                                intItemCPCount = intItemCPCount + 1
                                                            ' The outward leg has Direction OU. It also reads
                                                            ' AdditionalVesselInformation, DischargePort and
                                                            ' FinalDestinationCountry, which the inward block
                                                            ' does not handle.
                                                            Case "OutwardTransport"
                                                                ' The outward leg is appended after any legs already
                                                                ' in Transports.
                                                                objTranshipmentMovement.Transports.Add(New TradEPermit.UC.Transport)
                                                                objTranshipmentMovement.Transports(intItemCPCount).JobNumber = strJobNumber
                                                                objTranshipmentMovement.Transports(intItemCPCount).CRNumber = strCRNumber
                                                                objTranshipmentMovement.Transports(intItemCPCount).UserID = strUserID
                                                                objTranshipmentMovement.Transports(intItemCPCount).Direction = "OU"
                                                                ' Numbered by how many legs the collection holds
                                                                ' after the Add. An inward leg followed by an
                                                                ' outward leg gives Count 2 and SequenceNumber 2. An
                                                                ' outward leg on its own, or read first, gives Count
                                                                ' 1 and SequenceNumber 1.
                                                                If objTranshipmentMovement.Transports.Count > 1 Then
                                                                    objTranshipmentMovement.Transports(intItemCPCount).SequenceNumber = 2
                                                                Else
                                                                    objTranshipmentMovement.Transports(intItemCPCount).SequenceNumber = 1
                                                                End If
                                                                ' Children of the outward leg. TransportMeans is
                                                                ' read exactly as for the inward leg, into this
                                                                ' leg's entry.
                                                                For Each childNode_L5 As XmlNode In childNodes_L4
                                                                    '2 loop for each sub child node
                                                                    Dim childNodes_L6 As XmlNodeList = childNode_L5.ChildNodes
                                                                    strName = childNode_L5.Name
                                                                    If strName <> "#text" Then
                                                                        Select Case strName
                                                                            Case "TransportMeans"
                                                                                For Each childNode_L6 As XmlNode In childNodes_L6
                                                                                    '2 loop for each sub child node
                                                                                    Dim childNodes_L7 As XmlNodeList = childNode_L6.ChildNodes
                                                                                    strName = childNode_L6.Name
                                                                                    ' No #text test at this level. Text nodes match no
                                                                                    ' Case.
                                                                                    Select Case strName
                                                                                        Case "TransportMode"
                                                                                            For Each childNode_L7 As XmlNode In childNodes_L7
                                                                                                '2 loop for each sub child node
                                                                                                Dim childNodes_L8 As XmlNodeList = childNode_L7.ChildNodes
                                                                                                strName = childNode_L7.Name
                                                                                                If strName <> "#text" Then
                                                                                                    Select Case strName
                                                                                                        Case "ModeCode"
                                                                                                            objTranshipmentMovement.Transports(intItemCPCount).TransportModeCode = childNode_L7.InnerText.Trim
                                                                                                        Case "ConveyanceReferenceNumber"
                                                                                                            objTranshipmentMovement.Transports(intItemCPCount).TransportID = childNode_L7.InnerText.Trim
                                                                                                        Case "TransportIdentifier"
                                                                                                            objTranshipmentMovement.Transports(intItemCPCount).VesselName = childNode_L7.InnerText.Trim
                                                                                                    End Select
                                                                                                End If
                                                                                            Next
                                                                                        Case "MAWBOUCROBLNumber"
                                                                                            ' The bill number is read directly under
                                                                                            ' TransportMeans, as it is for the inward leg.
                                                                                            objTranshipmentMovement.Transports(intItemCPCount).MAWBOUCROBLNumber = childNode_L6.InnerText.Trim
                                                                                    End Select
                                                                                Next
                                                                            ' Vessel type, nationality and next or final loading
                                                                            ' port are stored as text. The tonnage is parsed as
                                                                            ' a number.
                                                                            Case "AdditionalVesselInformation"
                                                                                ' Walks the children of AdditionalVesselInformation.
                                                                                ' There is no #text test, and text nodes match no
                                                                                ' Case.
                                                                                For Each childNode_L7 As XmlNode In childNodes_L6
                                                                                    '2 loop for each sub child node
                                                                                    Dim childNodes_L8 As XmlNodeList = childNode_L7.ChildNodes
                                                                                    strName = childNode_L7.Name
                                                                                    Select Case strName
                                                                                        Case "VesselType"
                                                                                            ' The vessel type is copied as text. A repeated
                                                                                            ' element overwrites the earlier value.
                                                                                            objTranshipmentMovement.Transports(intItemCPCount).VesselType = childNode_L7.InnerText.Trim
                                                                                        Case "NetRegisterTonnage"
                                                                                            ' NetRegisterTonnage is the only numeric field in
                                                                                            ' this block. It is parsed as Double with the
                                                                                            ' current culture, so an empty element throws
                                                                                            ' FormatException and ends the parse with
                                                                                            ' Field:NetRegisterTonnage.
                                                                                            objTranshipmentMovement.Transports(intItemCPCount).NetRegisterTonnage = Convert.ToDouble(childNode_L7.InnerText.Trim)
                                                                                        Case "VesselNationality"
                                                                                            ' The vessel nationality is copied as trimmed text
                                                                                            ' with no code check.
                                                                                            objTranshipmentMovement.Transports(intItemCPCount).VesselNationality = childNode_L7.InnerText.Trim
                                                                                        Case "TowingVessel"
                                                                                            ' There is no #text check here; text nodes match no
                                                                                            ' Case and are passed over.
                                                                                            For Each childNode_L8 As XmlNode In childNodes_L8
                                                                                                '2 loop for each sub child node
                                                                                                strName = childNode_L8.Name
                                                                                                Select Case strName
                                                                                                    Case "ModeCode"
                                                                                                        ' Writes the same TransportModeCode as
                                                                                                        ' TransportMode/ModeCode. Whichever of the two
                                                                                                        ' appears later in the document is the value kept.
                                                                                                        objTranshipmentMovement.Transports(intItemCPCount).TransportModeCode = childNode_L8.InnerText.Trim
                                                                                                    Case "VesselID"
                                                                                                        ' The towing vessel's ID and name go into properties
                                                                                                        ' of their own and do not replace the leg's
                                                                                                        ' VesselName.
                                                                                                        objTranshipmentMovement.Transports(intItemCPCount).TowingVesselID = childNode_L8.InnerText.Trim
                                                                                                    Case "VesselName"
                                                                                                        objTranshipmentMovement.Transports(intItemCPCount).TowingVesselName = childNode_L8.InnerText.Trim
                                                                                                End Select
                                                                                            Next
                                                                                        Case "LoadingNextPort"
                                                                                            ' LoadingNextPort and LoadingFinalPort are copied as
                                                                                            ' trimmed text. A repeated element overwrites the
                                                                                            ' earlier value.
                                                                                            objTranshipmentMovement.Transports(intItemCPCount).LoadingNextPort = childNode_L7.InnerText.Trim
                                                                                        Case "LoadingFinalPort"
                                                                                            objTranshipmentMovement.Transports(intItemCPCount).LoadingFinalPort = childNode_L7.InnerText.Trim
                                                                                    End Select
                                                                                Next
                                                                            Case "DepartureDate"
                                                                                ' Same fixed year(4), month(2), day(2) layout as the
                                                                                ' other transport date, with
                                                                                ' DateTimeKind.Unspecified.
                                                                                objTranshipmentMovement.Transports(intItemCPCount).DepartureDate = New DateTime(Convert.ToInt32(childNode_L5.InnerText.Trim.Substring(0, 4)), Convert.ToInt32(childNode_L5.InnerText.Trim.Substring(4, 2)), Convert.ToInt32(childNode_L5.InnerText.Trim.Substring(6, 2)))
                                                                            Case "DischargePort"
                                                                                ' DischargePort and FinalDestinationCountry are read
                                                                                ' only for the outward leg. An inward leg leaves
                                                                                ' them unset.
                                                                                objTranshipmentMovement.Transports(intItemCPCount).DischargePort = childNode_L5.InnerText.Trim
                                                                            Case "FinalDestinationCountry"
                                                                                objTranshipmentMovement.Transports(intItemCPCount).FinalDestinationCountry = childNode_L5.InnerText.Trim
                                                                        End Select
                                                                    End If
                                                                Next
                                                                ' Advanced once the outward leg has been fully read.
                                                                intItemCPCount = intItemCPCount + 1
                                                        End Select
                                                    End If
                                                Next
                                                ' Cleared so a later Transport section starts
                                                ' filling from index 0 again.
                                                intItemCPCount = 0
                                            ' Party adds one Party object per recognised party
                                            ' element, each tagged with a two-letter Type code.
                                            ' Party element names that are not recognised are
                                            ' skipped.
                                            Case "Party"
                                                For Each childNode_L3 As XmlNode In childNodes_L2
                                                    '2 loop for each sub child node
                                                    Dim childNodes_L4 As XmlNodeList = childNode_L3.ChildNodes
                                                    strName = childNode_L3.Name
                                                    If strName <> "#text" Then
                                                        ' Party elements are matched by exact name. Each
                                                        ' Case builds its party, reads its children and
                                                        ' appends it. Parties therefore keeps document order
                                                        ' and may hold several parties of the same Type.
                                                        Select Case strName
                                                            Case "DeclarantParty"
                                                                ' Each party gets a new object, so parties already
                                                                ' added to Parties are not changed by later blocks.
                                                                ' The constructor text is job number, CR number and
                                                                ' user ID joined with the same two-letter code then
                                                                ' set as Type. For example, J1, C1 and U1 give
                                                                ' J1C1U1DT.
                                                                objParty = New TradEPermit.UC.Party(strJobNumber & strCRNumber & strUserID & "DT")
                                                                ' The party carries the same job, CR and user values
                                                                ' as every other record saved with this permit.
                                                                objParty.JobNumber = strJobNumber
                                                                objParty.CRNumber = strCRNumber
                                                                objParty.UserID = strUserID
                                                                ' Type DT, the same code as the suffix on the
                                                                ' constructor text above.
                                                                objParty.Type = "DT"
                                                                ' Walks the declarant's children. Only
                                                                ' PersonInformation and Telephone are matched.
                                                                For Each childNode_L5 As XmlNode In childNodes_L4
                                                                    'Loop 3rd level children.
                                                                    Dim childNodes_L6 As XmlNodeList = childNode_L5.ChildNodes
                                                                    strName = childNode_L5.Name
                                                                    If strName <> "#text" Then
                                                                        Select Case strName
                                                                            ' The declarant is read from PersonInformation and
                                                                            ' Telephone only. There is no PartyIdentification or
                                                                            ' address for this party.
                                                                            Case "PersonInformation"
                                                                                ' Walks the PersonInformation children, reading
                                                                                ' CodeValue and Name.
                                                                                For Each childNode_L6 As XmlNode In childNodes_L6
                                                                                    'Loop 4th level children.
                                                                                    Dim childNodes_L7 As XmlNodeList = childNode_L6.ChildNodes
                                                                                    strName = childNode_L6.Name
                                                                                    If strName <> "#text" Then
                                                                                        Select Case strName
                                                                                            Case "CodeValue"
                                                                                                ' CodeValue goes to ICNumber, not PartyCRNumber as
                                                                                                ' with the other parties. A repeated CodeValue keeps
                                                                                                ' the last value.
                                                                                                objParty.ICNumber = childNode_L6.InnerText.Trim
                                                                                            Case "Name"
                                                                                                ' Keeps the first non-empty Name. An empty Name
                                                                                                ' element does not claim the slot, so a later one
                                                                                                ' can still fill it. No length cut is applied here,
                                                                                                ' unlike the other parties.
                                                                                                If Len(objParty.Name1) <= 0 AndAlso Len(childNode_L6.InnerText.Trim) > 0 Then objParty.Name1 = childNode_L6.InnerText.Trim
                                                                                        End Select
                                                                                    End If
                                                                                Next
                                                                            Case "Telephone"
                                                                                ' The telephone number is the trimmed text of the
                                                                                ' Telephone element itself. A repeated element
                                                                                ' overwrites the earlier value.
                                                                                objParty.TelephoneNumber = childNode_L5.InnerText.Trim
                                                                        End Select
                                                                    End If
                                                                Next
                                                                ' Added after all children are read, so each party
                                                                ' element appends exactly one Party even when no
                                                                ' child matched. Two DeclarantParty elements give
                                                                ' two DT entries.
                                                                objTranshipmentMovement.Parties.Add(objParty)
                                                            Case "DeclaringAgentParty"
                                                                ' The declaring agent reads an ID and up to two
                                                                ' names. Its key and Type end in AE.
                                                                objParty = New TradEPermit.UC.Party(strJobNumber & strCRNumber & strUserID & "AE")
                                                                ' Stamped with the same identifiers as the
                                                                ' declarant.
                                                                objParty.JobNumber = strJobNumber
                                                                objParty.CRNumber = strCRNumber
                                                                objParty.UserID = strUserID
                                                                ' Type AE, matching the constructor suffix.
                                                                objParty.Type = "AE"
                                                                ' Walks the agent's children. PartyIdentification
                                                                ' supplies the ID and PartyName supplies the names.
                                                                For Each childNode_L5 As XmlNode In childNodes_L4
                                                                    'Loop 3rd level children.
                                                                    Dim childNodes_L6 As XmlNodeList = childNode_L5.ChildNodes
                                                                    strName = childNode_L5.Name
                                                                    If strName <> "#text" Then
                                                                        Select Case strName
                                                                            ' A repeated ID overwrites the earlier one; the last
                                                                            ' ID in the element is kept.
                                                                            Case "PartyIdentification"
                                                                                ' Walks PartyIdentification and copies each ID child
                                                                                ' into PartyCRNumber.
                                                                                For Each childNode_L6 As XmlNode In childNodes_L6
                                                                                    'Loop 4th level children.
                                                                                    Dim childNodes_L7 As XmlNodeList = childNode_L6.ChildNodes
                                                                                    strName = childNode_L6.Name
                                                                                    If strName <> "#text" Then
                                                                                        Select Case strName
                                                                                            Case "ID"
                                                                                                objParty.PartyCRNumber = childNode_L6.InnerText.Trim
                                                                                        End Select
                                                                                    End If
                                                                                Next
                                                                            ' PartyName may hold several Name children. They
                                                                            ' fill PartyName1 first and PartyName2 second.
                                                                            Case "PartyName"
                                                                                For Each childNode_L6 As XmlNode In childNodes_L6
                                                                                    'Loop 4th level children.
                                                                                    Dim childNodes_L7 As XmlNodeList = childNode_L6.ChildNodes
                                                                                    strName = childNode_L6.Name
                                                                                    If strName <> "#text" Then
                                                                                        Select Case strName
                                                                                            Case "Name"
                                                                                                ' The slot test looks at the stored value, not at
                                                                                                ' how many elements came before. An empty first Name
                                                                                                ' leaves PartyName1 empty, so the next Name fills
                                                                                                ' PartyName1 rather than PartyName2. A third Name,
                                                                                                ' arriving when both slots hold text, is dropped.
                                                                                                If Len(objParty.PartyName1) <= 0 Then
                                                                                                    If Len(childNode_L6.InnerText.Trim) > 50 Then
                                                                                                        ' The first Name is cut to 50 characters. A
                                                                                                        ' 60-character name keeps characters 1 to 50, and
                                                                                                        ' characters 51 to 60 are not stored in PartyName1.
                                                                                                        objParty.PartyName1 = Mid(childNode_L6.InnerText.Trim, 1, 50)
                                                                                                    Else
                                                                                                        ' A first Name of 50 characters or fewer is stored
                                                                                                        ' whole.
                                                                                                        objParty.PartyName1 = childNode_L6.InnerText.Trim
                                                                                                    End If
                                                                                                ElseIf Len(objParty.PartyName2) <= 0 Then
                                                                                                    If Len(childNode_L6.InnerText.Trim) > 50 Then
                                                                                                        objParty.PartyName2 = Mid(childNode_L6.InnerText.Trim, 51, 50)
                                                                                                    Else
                                                                                                        ' A second Name of 50 characters or fewer is stored
                                                                                                        ' whole in PartyName2.
                                                                                                        objParty.PartyName2 = childNode_L6.InnerText.Trim
                                                                                                    End If
                                                                                                End If
                                                                                        End Select
                                                                                    End If
                                                                                Next
                                                                        End Select
                                                                    End If
                                                                Next
                                                                ' Appended once the agent's children have been read,
                                                                ' even when none of them matched.
                                                                objTranshipmentMovement.Parties.Add(objParty)
                                                            Case "FreightForwarderParty"
                                                                ' The freight forwarder reads the same ID and name
                                                                ' children as the declaring agent, under the code
                                                                ' FW.
                                                                objParty = New TradEPermit.UC.Party(strJobNumber & strCRNumber & strUserID & "FW")
                                                                ' Stamped with the same identifiers as every other
                                                                ' party.
                                                                objParty.JobNumber = strJobNumber
                                                                objParty.CRNumber = strCRNumber
                                                                objParty.UserID = strUserID
                                                                ' Type FW, the same code as the constructor suffix.
                                                                objParty.Type = "FW"
                                                                ' Walks the forwarder's children.
                                                                ' PartyIdentification and PartyName are read, and
                                                                ' other children are skipped.
                                                                For Each childNode_L5 As XmlNode In childNodes_L4
                                                                    'Loop 3rd level children.
                                                                    Dim childNodes_L6 As XmlNodeList = childNode_L5.ChildNodes
                                                                    strName = childNode_L5.Name
                                                                    If strName <> "#text" Then
                                                                        Select Case strName
                                                                            Case "PartyIdentification"
                                                                                ' Each ID child overwrites PartyCRNumber, so the
                                                                                ' last ID is kept.
                                                                                For Each childNode_L6 As XmlNode In childNodes_L6
                                                                                    'Loop 4th level children.
                                                                                    Dim childNodes_L7 As XmlNodeList = childNode_L6.ChildNodes
                                                                                    strName = childNode_L6.Name
                                                                                    If strName <> "#text" Then
                                                                                        Select Case strName
                                                                                            Case "ID"
                                                                                                objParty.PartyCRNumber = childNode_L6.InnerText.Trim
                                                                                        End Select
                                                                                    End If
                                                                                Next
                                                                            Case "PartyName"
                                                                                ' Name children fill the two name slots in order,
                                                                                ' with the same handling of empty text as for the
                                                                                ' declaring agent.
                                                                                For Each childNode_L6 As XmlNode In childNodes_L6
                                                                                    'Loop 4th level children.
                                                                                    Dim childNodes_L7 As XmlNodeList = childNode_L6.ChildNodes
                                                                                    strName = childNode_L6.Name
                                                                                    If strName <> "#text" Then
                                                                                        Select Case strName
                                                                                            Case "Name"
                                                                                                If Len(objParty.PartyName1) <= 0 Then
                                                                                                    If Len(childNode_L6.InnerText.Trim) > 50 Then
                                                                                                        ' As for the declaring agent, the first Name keeps
                                                                                                        ' at most 50 characters.
                                                                                                        objParty.PartyName1 = Mid(childNode_L6.InnerText.Trim, 1, 50)
                                                                                                    Else
                                                                                                        ' A first Name of up to 50 characters goes into
                                                                                                        ' PartyName1 unchanged.
                                                                                                        objParty.PartyName1 = childNode_L6.InnerText.Trim
                                                                                                    End If
                                                                                                ElseIf Len(objParty.PartyName2) <= 0 Then
                                                                                                    If Len(childNode_L6.InnerText.Trim) > 50 Then
                                                                                                        objParty.PartyName2 = Mid(childNode_L6.InnerText.Trim, 51, 50)
                                                                                                    Else
                                                                                                        ' A second Name of up to 50 characters goes into
                                                                                                        ' PartyName2 unchanged.
                                                                                                        objParty.PartyName2 = childNode_L6.InnerText.Trim
                                                                                                    End If
                                                                                                End If
                                                                                        End Select
                                                                                    End If
                                                                                Next
                                                                        End Select
                                                                    End If
                                                                Next
                                                                ' Appended even if the forwarder element had no
                                                                ' matching children.
                                                                objTranshipmentMovement.Parties.Add(objParty)
                                                            Case "InwardCarrierAgentParty"
                                                                ' The inward carrier agent reads ID and names under
                                                                ' the code CG.
                                                                objParty = New TradEPermit.UC.Party(strJobNumber & strCRNumber & strUserID & "CG")
                                                                ' The inward carrier agent is stamped with the same
                                                                ' job, CR and user values as the other parties.
                                                                objParty.JobNumber = strJobNumber
                                                                objParty.CRNumber = strCRNumber
                                                                objParty.UserID = strUserID
                                                                ' Type CG for the inward carrier agent, matching its
                                                                ' constructor suffix.
                                                                objParty.Type = "CG"
                                                                ' Walks the inward carrier agent's children. Only
                                                                ' PartyIdentification and PartyName are matched.
                                                                For Each childNode_L5 As XmlNode In childNodes_L4
                                                                    'Loop 3rd level children.
                                                                    Dim childNodes_L6 As XmlNodeList = childNode_L5.ChildNodes
                                                                    strName = childNode_L5.Name
                                                                    If strName <> "#text" Then
                                                                        Select Case strName
                                                                            Case "PartyIdentification"
                                                                                ' Each ID child found here overwrites PartyCRNumber.
                                                                                For Each childNode_L6 As XmlNode In childNodes_L6
                                                                                    'Loop 4th level children.
                                                                                    Dim childNodes_L7 As XmlNodeList = childNode_L6.ChildNodes
                                                                                    strName = childNode_L6.Name
                                                                                    If strName <> "#text" Then
                                                                                        Select Case strName
                                                                                            Case "ID"
                                                                                                objParty.PartyCRNumber = childNode_L6.InnerText.Trim
                                                                                        End Select
                                                                                    End If
                                                                                Next
                                                                            Case "PartyName"
                                                                                ' Name children fill PartyName1 and then PartyName2.
                                                                                ' A third Name, arriving when both hold text, is
                                                                                ' dropped.
                                                                                For Each childNode_L6 As XmlNode In childNodes_L6
                                                                                    'Loop 4th level children.
                                                                                    Dim childNodes_L7 As XmlNodeList = childNode_L6.ChildNodes
                                                                                    strName = childNode_L6.Name
                                                                                    If strName <> "#text" Then
                                                                                        Select Case strName
                                                                                            Case "Name"
                                                                                                If Len(objParty.PartyName1) <= 0 Then
                                                                                                    If Len(childNode_L6.InnerText.Trim) > 50 Then
                                                                                                        ' First Name capped at 50 characters, the same as
                                                                                                        ' the other agent parties.
                                                                                                        objParty.PartyName1 = Mid(childNode_L6.InnerText.Trim, 1, 50)
                                                                                                    Else
                                                                                                        ' A first Name of 50 characters or fewer is stored
                                                                                                        ' as read.
                                                                                                        objParty.PartyName1 = childNode_L6.InnerText.Trim
                                                                                                    End If
                                                                                                ElseIf Len(objParty.PartyName2) <= 0 Then
                                                                                                    If Len(childNode_L6.InnerText.Trim) > 50 Then
                                                                                                        objParty.PartyName2 = Mid(childNode_L6.InnerText.Trim, 51, 50)
                                                                                                    Else
                                                                                                        ' A second Name of 50 characters or fewer is stored
                                                                                                        ' as read.
                                                                                                        objParty.PartyName2 = childNode_L6.InnerText.Trim
                                                                                                    End If
                                                                                                End If
                                                                                        End Select
                                                                                    End If
                                                                                Next
                                                                        End Select
                                                                    End If
                                                                Next
                                                                ' Appended after its children are read. Two
                                                                ' InwardCarrierAgentParty elements give two CG
                                                                ' entries.
                                                                objTranshipmentMovement.Parties.Add(objParty)
                                                            Case "ImporterParty"
                                                                ' The importer reads ID and names under the code IM,
                                                                ' with a 35-character name limit instead of 50.
                                                                objParty = New TradEPermit.UC.Party(strJobNumber & strCRNumber & strUserID & "IM")
                                                                ' The importer carries the same identifiers as every
                                                                ' other party.
                                                                objParty.JobNumber = strJobNumber
                                                                objParty.CRNumber = strCRNumber
                                                                objParty.UserID = strUserID
                                                                ' Type IM for the importer.
                                                                objParty.Type = "IM"
                                                                ' Walks the importer's children. PartyIdentification
                                                                ' and PartyName are read.
                                                                For Each childNode_L5 As XmlNode In childNodes_L4
                                                                    'Loop 3rd level children.
                                                                    Dim childNodes_L6 As XmlNodeList = childNode_L5.ChildNodes
                                                                    strName = childNode_L5.Name
                                                                    If strName <> "#text" Then
                                                                        Select Case strName
                                                                            Case "PartyIdentification"
                                                                                ' Walks PartyIdentification. Any ID child overwrites
                                                                                ' the previous one.
                                                                                For Each childNode_L6 As XmlNode In childNodes_L6
                                                                                    'Loop 4th level children.
                                                                                    Dim childNodes_L7 As XmlNodeList = childNode_L6.ChildNodes
                                                                                    strName = childNode_L6.Name
                                                                                    ' An ordinal match on ID, so a node named #text
                                                                                    ' never passes and needs no separate check.
                                                                                    If strName.Equals("ID") Then
                                                                                        objParty.PartyCRNumber = childNode_L6.InnerText.Trim
                                                                                    End If
                                                                                Next
                                                                            Case "PartyName"
                                                                                ' The importer's Name children fill the two slots in
                                                                                ' the same order as for the other parties.
                                                                                For Each childNode_L6 As XmlNode In childNodes_L6
                                                                                    'Loop 4th level children.
                                                                                    Dim childNodes_L7 As XmlNodeList = childNode_L6.ChildNodes
                                                                                    strName = childNode_L6.Name
                                                                                    If strName <> "#text" Then
                                                                                        Select Case strName
                                                                                            Case "Name"
                                                                                                ' The same slot order as the other parties, but with
                                                                                                ' 35 as the length threshold instead of 50.
                                                                                                If Len(objParty.PartyName1) <= 0 Then
                                                                                                    If Len(childNode_L6.InnerText.Trim) > 35 Then
                                                                                                        ' Importer names are cut at 35 characters. A
                                                                                                        ' 40-character name keeps characters 1 to 35.
                                                                                                        objParty.PartyName1 = Mid(childNode_L6.InnerText.Trim, 1, 35)
                                                                                                    Else
                                                                                                        ' A first Name of 35 characters or fewer is stored
                                                                                                        ' whole.
                                                                                                        objParty.PartyName1 = childNode_L6.InnerText.Trim
                                                                                                    End If
                                                                                                ElseIf Len(objParty.PartyName2) <= 0 Then
                                                                                                    If Len(childNode_L6.InnerText.Trim) > 35 Then
                                                                                                        objParty.PartyName2 = Mid(childNode_L6.InnerText.Trim, 36, 35)
                                                                                                    Else
                                                                                                        ' A second Name of up to 35 characters is stored
                                                                                                        ' whole in PartyName2.
                                                                                                        objParty.PartyName2 = childNode_L6.InnerText.Trim
                                                                                                    End If
                                                                                                End If
                                                                                        End Select
                                                                                    End If
                                                                                Next
                                                                        End Select
                                                                    End If
                                                                Next
                                                                ' Appended once the importer element has been read.
                                                                objTranshipmentMovement.Parties.Add(objParty)
                                                            Case "OutwardCarrierAgentParty"
                                                                ' The outward carrier agent reads ID and names under
                                                                ' the code CA, with the 50-character limit.
                                                                objParty = New TradEPermit.UC.Party(strJobNumber & strCRNumber & strUserID & "CA")
                                                                ' Stamped with the job, CR and user values, as every
                                                                ' party is.
                                                                objParty.JobNumber = strJobNumber
                                                                objParty.CRNumber = strCRNumber
                                                                objParty.UserID = strUserID
                                                                ' Type CA for the outward carrier agent.
                                                                objParty.Type = "CA"
                                                                ' Walks the outward carrier agent's children.
                                                                ' PartyIdentification and PartyName are matched.
                                                                For Each childNode_L5 As XmlNode In childNodes_L4
                                                                    'Loop 3rd level children.
                                                                    Dim childNodes_L6 As XmlNodeList = childNode_L5.ChildNodes
                                                                    strName = childNode_L5.Name
                                                                    If strName <> "#text" Then
                                                                        Select Case strName
                                                                            Case "PartyIdentification"
                                                                                For Each childNode_L6 As XmlNode In childNodes_L6
                                                                                    'Loop 4th level children.
                                                                                    Dim childNodes_L7 As XmlNodeList = childNode_L6.ChildNodes
                                                                                    strName = childNode_L6.Name
                                                                                    ' An exact match on ID. Text nodes and other names
                                                                                    ' are skipped without a separate test.
                                                                                    If strName.Equals("ID") Then
                                                                                        objParty.PartyCRNumber = childNode_L6.InnerText.Trim
                                                                                    End If
                                                                                Next
                                                                            Case "PartyName"
                                                                                ' Name children fill PartyName1 and then PartyName2,
                                                                                ' with the 50-character threshold.
                                                                                For Each childNode_L6 As XmlNode In childNodes_L6
                                                                                    'Loop 4th level children.
                                                                                    Dim childNodes_L7 As XmlNodeList = childNode_L6.ChildNodes
                                                                                    strName = childNode_L6.Name
                                                                                    If strName <> "#text" Then
                                                                                        Select Case strName
                                                                                            Case "Name"
                                                                                                If Len(objParty.PartyName1) <= 0 Then
                                                                                                    If Len(childNode_L6.InnerText.Trim) > 50 Then
                                                                                                        ' First Name capped at 50 characters.
                                                                                                        objParty.PartyName1 = Mid(childNode_L6.InnerText.Trim, 1, 50)
                                                                                                    Else
                                                                                                        ' A first Name within the limit is stored unchanged.
                                                                                                        objParty.PartyName1 = childNode_L6.InnerText.Trim
                                                                                                    End If
                                                                                                ElseIf Len(objParty.PartyName2) <= 0 Then
                                                                                                    If Len(childNode_L6.InnerText.Trim) > 50 Then
                                                                                                        objParty.PartyName2 = Mid(childNode_L6.InnerText.Trim, 51, 50)
                                                                                                    Else
                                                                                                        ' A second Name within the limit is stored
                                                                                                        ' unchanged.
                                                                                                        objParty.PartyName2 = childNode_L6.InnerText.Trim
                                                                                                    End If
                                                                                                End If
                                                                                        End Select
                                                                                    End If
                                                                                Next
                                                                        End Select
                                                                    End If
                                                                Next
                                                                ' Appended once the outward carrier agent element
                                                                ' has been read.
                                                                objTranshipmentMovement.Parties.Add(objParty)
                                                            Case "ExporterParty"
                                                                ' The exporter nests ID and name one level deeper
                                                                ' under PartyDetail, and also reads a full address
                                                                ' from AddressLine.
                                                                objParty = New TradEPermit.UC.Party(strJobNumber & strCRNumber & strUserID & "EX")
                                                                ' The exporter is stamped with the same identifiers
                                                                ' as the other parties.
                                                                objParty.JobNumber = strJobNumber
                                                                objParty.CRNumber = strCRNumber
                                                                objParty.UserID = strUserID
                                                                ' Type EX for the exporter.
                                                                objParty.Type = "EX"
                                                                ' Walks the exporter's children. Only PartyDetail
                                                                ' and AddressLine are matched, so an ID or a name
                                                                ' placed directly under ExporterParty is ignored.
                                                                For Each childNode_L5 As XmlNode In childNodes_L4
                                                                    'Loop 3rd level children.
                                                                    Dim childNodes_L6 As XmlNodeList = childNode_L5.ChildNodes
                                                                    strName = childNode_L5.Name
                                                                    If strName <> "#text" Then
                                                                        Select Case strName
                                                                            ' PartyDetail holds the exporter's
                                                                            ' PartyIdentification and PartyName one level down.
                                                                            Case "PartyDetail"
                                                                                For Each childNode_L6 As XmlNode In childNodes_L6
                                                                                    'Loop 4th level children.
                                                                                    Dim childNodes_L7 As XmlNodeList = childNode_L6.ChildNodes
                                                                                    strName = childNode_L6.Name
                                                                                    If strName <> "#text" Then
                                                                                        Select Case strName
                                                                                            Case "PartyIdentification"
                                                                                                For Each childNode_L7 As XmlNode In childNodes_L7
                                                                                                    'Loop 5th level children.
                                                                                                    strName = childNode_L7.Name
                                                                                                    If strName <> "#text" Then
                                                                                                        Select Case strName
                                                                                                            Case "ID"
                                                                                                                objParty.PartyCRNumber = childNode_L6.InnerText.Trim
                                                                                                        End Select
                                                                                                    End If
                                                                                                Next
                                                                                            ' PartyName under PartyDetail is read one level
                                                                                            ' deeper than for the agents, but with the same two
                                                                                            ' slots and the same 50-character threshold.
                                                                                            Case "PartyName"
                                                                                                For Each childNode_L7 As XmlNode In childNodes_L7
                                                                                                    'Loop 5th level children.
                                                                                                    strName = childNode_L7.Name
                                                                                                    If strName <> "#text" Then
                                                                                                        Select Case strName
                                                                                                            Case "Name"
                                                                                                                If Len(objParty.PartyName1) <= 0 Then
                                                                                                                    If Len(childNode_L7.InnerText.Trim) > 50 Then
                                                                                                                        objParty.PartyName1 = Mid(childNode_L7.InnerText.Trim, 1, 50)
                                                                                                                    Else
                                                                                                                        ' A first Name of up to 50 characters is stored
                                                                                                                        ' whole.
                                                                                                                        objParty.PartyName1 = childNode_L7.InnerText.Trim
                                                                                                                    End If
                                                                                                                ElseIf Len(objParty.PartyName2) <= 0 Then
                                                                                                                    If Len(childNode_L7.InnerText.Trim) > 50 Then
                                                                                                                        objParty.PartyName2 = Mid(childNode_L7.InnerText.Trim, 51, 50)
                                                                                                                    Else
                                                                                                                        ' A second Name of up to 50 characters is stored
                                                                                                                        ' whole.
                                                                                                                        objParty.PartyName2 = childNode_L7.InnerText.Trim
                                                                                                                    End If
                                                                                                                End If
                                                                                                        End Select
                                                                                                    End If
                                                                                                Next
                                                                                        End Select
                                                                                    End If
                                                                                Next
                                                                            ' The first two Line elements fill PartyAddress1
                                                                            ' then PartyAddress2, and a third or later is
                                                                            ' dropped. An empty Line leaves its slot open. City,
                                                                            ' subentity, postal zone and country keep the last
                                                                            ' value read.
                                                                            Case "AddressLine"
                                                                                ' Walks the children of AddressLine without a #text
                                                                                ' test. Text nodes match no Case.
                                                                                For Each childNode_L6 As XmlNode In childNodes_L6
                                                                                    strName = childNode_L6.Name
                                                                                    Select Case strName
                                                                                        Case "Line"
                                                                                            ' Example: Line texts A, B and C give PartyAddress1
                                                                                            ' A and PartyAddress2 B, and C is dropped.
                                                                                            If Len(objParty.PartyAddress1) <= 0 Then
                                                                                                objParty.PartyAddress1 = childNode_L6.InnerText.Trim
                                                                                            ElseIf Len(objParty.PartyAddress2) <= 0 Then
                                                                                                objParty.PartyAddress2 = childNode_L6.InnerText.Trim
                                                                                            End If
                                                                                        Case "CityName"
                                                                                            ' The city and the other address parts are copied as
                                                                                            ' text. A repeated element overwrites the earlier
                                                                                            ' value.
                                                                                            objParty.CityName = childNode_L6.InnerText.Trim
                                                                                        Case "CountrySubentityCode"
                                                                                            ' The subentity code and the subentity name are
                                                                                            ' separate properties and are read independently of
                                                                                            ' each other.
                                                                                            objParty.CountrySubentityCode = childNode_L6.InnerText.Trim
                                                                                        Case "CountrySubentity"
                                                                                            objParty.CountrySubentity = childNode_L6.InnerText.Trim
                                                                                        Case "PostalZone"
                                                                                            ' The postal zone is stored as text, so leading
                                                                                            ' zeros are kept.
                                                                                            objParty.PostalZone = childNode_L6.InnerText.Trim
                                                                                        Case "CountryCode"
                                                                                            ' The country code is copied as trimmed text with no
                                                                                            ' check against any list.
                                                                                            objParty.CountryCode = childNode_L6.InnerText.Trim
                                                                                    End Select
                                                                                Next
                                                                        End Select
                                                                    End If
                                                                Next
                                                                ' Appended once both PartyDetail and AddressLine
                                                                ' have been read.
                                                                objTranshipmentMovement.Parties.Add(objParty)
                                                            Case "ConsigneeParty"
                                                                ' The consignee reads names and address only; it has
                                                                ' no ID child.
                                                                objParty = New TradEPermit.UC.Party(strJobNumber & strCRNumber & strUserID & "CN")
                                                                ' The consignee carries the same job, CR and user
                                                                ' values as the other parties.
                                                                objParty.JobNumber = strJobNumber
                                                                objParty.CRNumber = strCRNumber
                                                                objParty.UserID = strUserID
                                                                ' Type CN for the consignee.
                                                                objParty.Type = "CN"
                                                                ' Walks the consignee's children. PartyName and
                                                                ' AddressLine are read.
                                                                For Each childNode_L5 As XmlNode In childNodes_L4
                                                                    'Loop 3rd level children.
                                                                    Dim childNodes_L6 As XmlNodeList = childNode_L5.ChildNodes
                                                                    strName = childNode_L5.Name
                                                                    If strName <> "#text" Then
                                                                        Select Case strName
                                                                            Case "PartyName"
                                                                                ' Name children fill PartyName1 and then PartyName2
                                                                                ' in document order.
                                                                                For Each childNode_L6 As XmlNode In childNodes_L6
                                                                                    'Loop 4th level children.
                                                                                    Dim childNodes_L7 As XmlNodeList = childNode_L6.ChildNodes
                                                                                    strName = childNode_L6.Name
                                                                                    If strName <> "#text" Then
                                                                                        Select Case strName
                                                                                            Case "Name"
                                                                                                If Len(objParty.PartyName1) <= 0 Then
                                                                                                    If Len(childNode_L6.InnerText.Trim) > 50 Then
                                                                                                        ' First Name capped at 50 characters.
                                                                                                        objParty.PartyName1 = Mid(childNode_L6.InnerText.Trim, 1, 50)
                                                                                                    Else
                                                                                                        ' A first Name of up to 50 characters is stored
                                                                                                        ' whole.
                                                                                                        objParty.PartyName1 = childNode_L6.InnerText.Trim
                                                                                                    End If
                                                                                                ElseIf Len(objParty.PartyName2) <= 0 Then
                                                                                                    If Len(childNode_L6.InnerText.Trim) > 50 Then
                                                                                                        objParty.PartyName2 = Mid(childNode_L6.InnerText.Trim, 51, 50)
                                                                                                    Else
                                                                                                        ' A second Name of up to 50 characters is stored
                                                                                                        ' whole.
                                                                                                        objParty.PartyName2 = childNode_L6.InnerText.Trim
                                                                                                    End If
                                                                                                End If
                                                                                        End Select
                                                                                    End If
                                                                                Next
                                                                            ' Same address rules as the exporter: two Line
                                                                            ' slots, and the last value wins for the other
                                                                            ' parts.
                                                                            Case "AddressLine"
                                                                                ' Walks AddressLine without a #text test. Text nodes
                                                                                ' match no Case.
                                                                                For Each childNode_L6 As XmlNode In childNodes_L6
                                                                                    strName = childNode_L6.Name
                                                                                    Select Case strName
                                                                                        Case "Line"
                                                                                            ' The first non-empty Line fills PartyAddress1. The
                                                                                            ' next Line fills PartyAddress2.
                                                                                            If Len(objParty.PartyAddress1) <= 0 Then
                                                                                                objParty.PartyAddress1 = childNode_L6.InnerText.Trim
                                                                                            ElseIf Len(objParty.PartyAddress2) <= 0 Then
                                                                                                objParty.PartyAddress2 = childNode_L6.InnerText.Trim
                                                                                            End If
                                                                                        Case "CityName"
                                                                                            ' City, subentity, postal zone and country are each
                                                                                            ' copied as trimmed text. A repeated element
                                                                                            ' overwrites the earlier value.
                                                                                            objParty.CityName = childNode_L6.InnerText.Trim
                                                                                        Case "CountrySubentityCode"
                                                                                            objParty.CountrySubentityCode = childNode_L6.InnerText.Trim
                                                                                        Case "CountrySubentity"
                                                                                            objParty.CountrySubentity = childNode_L6.InnerText.Trim
                                                                                        Case "PostalZone"
                                                                                            objParty.PostalZone = childNode_L6.InnerText.Trim
                                                                                        Case "CountryCode"
                                                                                            objParty.CountryCode = childNode_L6.InnerText.Trim
                                                                                    End Select
                                                                                Next
                                                                        End Select
                                                                    End If
                                                                Next
                                                                ' Appended once the consignee's children have been
                                                                ' read.
                                                                objTranshipmentMovement.Parties.Add(objParty)
                                                            Case "EndUserParty"
                                                                ' The end user reads names and address only, under
                                                                ' the code UC.
                                                                objParty = New TradEPermit.UC.Party(strJobNumber & strCRNumber & strUserID & "UC")
                                                                ' The end user is stamped with the same identifiers
                                                                ' as every other party.
                                                                objParty.JobNumber = strJobNumber
                                                                objParty.CRNumber = strCRNumber
                                                                objParty.UserID = strUserID
                                                                ' Type UC, matching the constructor suffix.
                                                                objParty.Type = "UC"
                                                                ' Walks the end user's children. PartyName and
                                                                ' AddressLine are matched.
                                                                For Each childNode_L5 As XmlNode In childNodes_L4
                                                                    'Loop 3rd level children.
                                                                    Dim childNodes_L6 As XmlNodeList = childNode_L5.ChildNodes
                                                                    strName = childNode_L5.Name
                                                                    If strName <> "#text" Then
                                                                        Select Case strName
                                                                            Case "PartyName"
                                                                                ' Name children fill PartyName1 and then PartyName2.
                                                                                For Each childNode_L6 As XmlNode In childNodes_L6
                                                                                    'Loop 4th level children.
                                                                                    Dim childNodes_L7 As XmlNodeList = childNode_L6.ChildNodes
                                                                                    strName = childNode_L6.Name
                                                                                    If strName <> "#text" Then
                                                                                        Select Case strName
                                                                                            Case "Name"
                                                                                                If Len(objParty.PartyName1) <= 0 Then
                                                                                                    If Len(childNode_L6.InnerText.Trim) > 50 Then
                                                                                                        ' First Name capped at 50 characters.
                                                                                                        objParty.PartyName1 = Mid(childNode_L6.InnerText.Trim, 1, 50)
                                                                                                    Else
                                                                                                        ' A first Name of up to 50 characters is stored
                                                                                                        ' unchanged.
                                                                                                        objParty.PartyName1 = childNode_L6.InnerText.Trim
                                                                                                    End If
                                                                                                ElseIf Len(objParty.PartyName2) <= 0 Then
                                                                                                    If Len(childNode_L6.InnerText.Trim) > 50 Then
                                                                                                        objParty.PartyName2 = Mid(childNode_L6.InnerText.Trim, 51, 50)
                                                                                                    Else
                                                                                                        ' A second Name of up to 50 characters is stored
                                                                                                        ' unchanged.
                                                                                                        objParty.PartyName2 = childNode_L6.InnerText.Trim
                                                                                                    End If
                                                                                                End If
                                                                                        End Select
                                                                                    End If
                                                                                Next
                                                                            ' Same two-slot Line rule as the other address
                                                                            ' blocks.
                                                                            Case "AddressLine"
                                                                                ' Walks AddressLine without a #text test. Text nodes
                                                                                ' match no Case.
                                                                                For Each childNode_L6 As XmlNode In childNodes_L6
                                                                                    strName = childNode_L6.Name
                                                                                    Select Case strName
                                                                                        Case "Line"
                                                                                            ' Two Line slots are filled in order. A Line
                                                                                            ' arriving when both hold text is dropped.
                                                                                            If Len(objParty.PartyAddress1) <= 0 Then
                                                                                                objParty.PartyAddress1 = childNode_L6.InnerText.Trim
                                                                                            ElseIf Len(objParty.PartyAddress2) <= 0 Then
                                                                                                objParty.PartyAddress2 = childNode_L6.InnerText.Trim
                                                                                            End If
                                                                                        Case "CityName"
                                                                                            ' The address parts keep the last value read.
                                                                                            objParty.CityName = childNode_L6.InnerText.Trim
                                                                                        Case "CountrySubentityCode"
                                                                                            objParty.CountrySubentityCode = childNode_L6.InnerText.Trim
                                                                                        Case "CountrySubentity"
                                                                                            objParty.CountrySubentity = childNode_L6.InnerText.Trim
                                                                                        Case "PostalZone"
                                                                                            objParty.PostalZone = childNode_L6.InnerText.Trim
                                                                                        Case "CountryCode"
                                                                                            objParty.CountryCode = childNode_L6.InnerText.Trim
                                                                                    End Select
                                                                                Next
                                                                        End Select
                                                                    End If
                                                                Next
                                                                ' Appended once the end user element has been read.
                                                                objTranshipmentMovement.Parties.Add(objParty)
                                                            Case "HandlingAgentParty"
                                                                ' The handling agent reads ID and names under the
                                                                ' code AH.
                                                                objParty = New TradEPermit.UC.Party(strJobNumber & strCRNumber & strUserID & "AH")
                                                                ' The handling agent carries the same identifiers as
                                                                ' the other parties.
                                                                objParty.JobNumber = strJobNumber
                                                                objParty.CRNumber = strCRNumber
                                                                objParty.UserID = strUserID
                                                                ' Type AH for the handling agent.
                                                                objParty.Type = "AH"
                                                                ' Walks the handling agent's children.
                                                                ' PartyIdentification and PartyName are matched.
                                                                For Each childNode_L5 As XmlNode In childNodes_L4
                                                                    'Loop 3rd level children.
                                                                    Dim childNodes_L6 As XmlNodeList = childNode_L5.ChildNodes
                                                                    strName = childNode_L5.Name
                                                                    If strName <> "#text" Then
                                                                        Select Case strName
                                                                            Case "PartyIdentification"
                                                                                ' Any ID child overwrites PartyCRNumber, so the last
                                                                                ' ID is kept.
                                                                                For Each childNode_L6 As XmlNode In childNodes_L6
                                                                                    'Loop 4th level children.
                                                                                    Dim childNodes_L7 As XmlNodeList = childNode_L6.ChildNodes
                                                                                    strName = childNode_L6.Name
                                                                                    ' An ordinal match on ID, so text nodes are skipped
                                                                                    ' without a separate check.
                                                                                    If strName.Equals("ID") Then
                                                                                        objParty.PartyCRNumber = childNode_L6.InnerText.Trim
                                                                                    End If
                                                                                Next
                                                                            Case "PartyName"
                                                                                ' Name children fill PartyName1 and then PartyName2,
                                                                                ' with the 50-character threshold.
                                                                                For Each childNode_L6 As XmlNode In childNodes_L6
                                                                                    'Loop 4th level children.
                                                                                    Dim childNodes_L7 As XmlNodeList = childNode_L6.ChildNodes
                                                                                    strName = childNode_L6.Name
                                                                                    If strName <> "#text" Then
                                                                                        Select Case strName
                                                                                            Case "Name"
                                                                                                If Len(objParty.PartyName1) <= 0 Then
                                                                                                    If Len(childNode_L6.InnerText.Trim) > 50 Then
                                                                                                        ' First Name capped at 50 characters.
                                                                                                        objParty.PartyName1 = Mid(childNode_L6.InnerText.Trim, 1, 50)
                                                                                                    Else
                                                                                                        ' A first Name within 50 characters is stored whole.
                                                                                                        objParty.PartyName1 = childNode_L6.InnerText.Trim
                                                                                                    End If
                                                                                                ElseIf Len(objParty.PartyName2) <= 0 Then
                                                                                                    If Len(childNode_L6.InnerText.Trim) > 50 Then
                                                                                                        objParty.PartyName2 = Mid(childNode_L6.InnerText.Trim, 51, 50)
                                                                                                    Else
                                                                                                        ' A second Name within 50 characters is stored
                                                                                                        ' whole.
                                                                                                        objParty.PartyName2 = childNode_L6.InnerText.Trim
                                                                                                    End If
                                                                                                End If
                                                                                        End Select
                                                                                    End If
                                                                                Next
                                                                        End Select
                                                                    End If
                                                                Next
                                                                ' Appended once the handling agent element has been
                                                                ' read.
                                                                objTranshipmentMovement.Parties.Add(objParty)
                                                        End Select
                                                    End If
                                                Next
                                            ' Licence is read from the section element itself,
                                            ' with no nested loop. Each Licence element yields at
                                            ' most one licence entry.
                                            Case "Licence"
                                                ' intLiceCount begins at 1, so the first four
                                                ' elements pass this test. A fifth Licence arrives
                                                ' with the counter at 5 and is not stored.
                                                If intLiceCount < 5 Then
                                                    ' The entry is added before its fields are set and
                                                    ' is addressed through Count - 1, so its position
                                                    ' does not depend on intLiceCount.
                                                    objTranshipmentMovement.Licences.Add(New TradEPermit.UC.Licence)
                                                    ' The licence carries the same job, CR and user
                                                    ' values as every other child record.
                                                    objTranshipmentMovement.Licences(objTranshipmentMovement.Licences.Count - 1).JobNumber = strJobNumber
                                                    objTranshipmentMovement.Licences(objTranshipmentMovement.Licences.Count - 1).CRNumber = strCRNumber
                                                    objTranshipmentMovement.Licences(objTranshipmentMovement.Licences.Count - 1).UserID = strUserID
                                                    ' The licence number is the element's whole
                                                    ' InnerText. If Licence has child elements, their
                                                    ' texts are joined together into IDNumber.
                                                    objTranshipmentMovement.Licences(objTranshipmentMovement.Licences.Count - 1).IDNumber = childNode_L1.InnerText.Trim
                                                    objTranshipmentMovement.Licences(objTranshipmentMovement.Licences.Count - 1).SequenceNumber = intLiceCount + 1
                                                End If
                                                ' Advanced even when the entry is skipped, so it
                                                ' counts every Licence element seen, not only the
                                                ' stored ones.
                                                intLiceCount = intLiceCount + 1
                                            Case "SupportingDocumentReference"
                                                ' At most 10 supporting documents are kept across
                                                ' the whole call. The object is filled before Add,
                                                ' so a skipped element leaves no partial entry
                                                ' behind.
                                                If intDocRefCount < 10 Then
                                                    ' The document object is built locally and is added
                                                    ' to SupportingDocRefs only after all of its
                                                    ' children have been read.
                                                    Dim objSupportingDoc As New TradEPermit.UC.SupportingDocRef
                                                    objSupportingDoc.JobNumber = strJobNumber
                                                    objSupportingDoc.CRNumber = strCRNumber
                                                    objSupportingDoc.UserID = strUserID
                                                    ' Numbers stored documents 1 to 10 in document
                                                    ' order.
                                                    objSupportingDoc.SequenceNumber = intDocRefCount + 1

                                                    ' Walks the reference's children. Only DocumentID
                                                    ' and Filename are read.
                                                    For Each childNode_L2 As XmlNode In childNode_L1
                                                        '1 loop for each sub child node
                                                        strName = childNode_L2.Name
                                                        If strName <> "#text" Then
                                                            Select Case strName
                                                                Case "DocumentID"
                                                                    ' DocumentID and Filename are copied as text; a
                                                                    ' repeated child keeps the last value.
                                                                    objSupportingDoc.DocumentID = childNode_L2.InnerText.Trim
                                                                Case "Filename"
                                                                    ' The Filename text is stored in FileName unchanged
                                                                    ' apart from trimming.
                                                                    objSupportingDoc.FileName = childNode_L2.InnerText.Trim
                                                            End Select
                                                        End If
                                                    Next

                                                    ' Appended even when neither DocumentID nor Filename
                                                    ' was present, leaving only the identifiers and the
                                                    ' sequence set.
                                                    objTranshipmentMovement.SupportingDocRefs.Add(objSupportingDoc)
                                                    ' Advanced only for stored documents, so
                                                    ' SequenceNumber values run from 1 to 10 with no
                                                    ' gaps.
                                                    intDocRefCount = intDocRefCount + 1
                                                End If
                                            Case "Item"
                                                ' At most 50 items are stored; from the 51st on, the
                                                ' Item element is skipped whole. Summary
                                                ' NumberOfItems is read separately from the document
                                                ' and is not compared with how many items were kept.
                                                If intCommoCount < 50 Then
                                                    ' The item is added before its children are read.
                                                    ' Every child below writes into
                                                    ' Items(intCommoCount), the entry just added.
                                                    objTranshipmentMovement.Items.Add(New TradEPermit.UC.Item)
                                                    ' Each item is stamped with the job, CR and user
                                                    ' values passed in.
                                                    objTranshipmentMovement.Items(intCommoCount).JobNumber = strJobNumber
                                                    objTranshipmentMovement.Items(intCommoCount).CRNumber = strCRNumber
                                                    objTranshipmentMovement.Items(intCommoCount).UserID = strUserID
                                                    ' The default sequence is the item's position plus
                                                    ' one, so the first stored item gets 1.
                                                    objTranshipmentMovement.Items(intCommoCount).SequenceNumber = intCommoCount + 1
                                                    ' Walks the item's children in document order. Most
                                                    ' single-valued fields keep their last occurrence,
                                                    ' while descriptions, products and marks are
                                                    ' appended.
                                                    For Each childNode_L2 As XmlNode In childNode_L1
                                                        'Loop 2nd level children.
                                                        Dim childNodes_L3 As XmlNodeList = childNode_L2.ChildNodes
                                                        strName = childNode_L2.Name
                                                        If strName <> "#text" Then
                                                            ' Item children are matched by exact name. Unknown
                                                            ' elements are passed over without error.
                                                            Select Case strName
                                                                Case "ItemSequenceNumeric"
                                                                    ' Replaces the default SequenceNumber with the
                                                                    ' document's number. Child records below keep
                                                                    ' ItemNumber = position + 1 (descriptions, products,
                                                                    ' marks), so the two can differ when the document
                                                                    ' numbers items from something other than 1 or out
                                                                    ' of order.
                                                                    objTranshipmentMovement.Items(intCommoCount).SequenceNumber = Convert.ToInt32(childNode_L2.InnerText.Trim)
                                                                Case "ItemHarmonizedSystemCode"
                                                                    ' The HS code is stored as trimmed text, and leading
                                                                    ' zeros are kept.
                                                                    objTranshipmentMovement.Items(intCommoCount).HSCode = childNode_L2.InnerText.Trim
                                                                Case "GoodsDescription"
                                                                    ' Every GoodsDescription element adds its own
                                                                    ' ItemDescription of type GDS. intItemCMCount
                                                                    ' indexes it and gives its SequenceNumber, counting
                                                                    ' from 1 within the current item.
                                                                    objTranshipmentMovement.Items(intCommoCount).ItemDescriptions.Add(New TradEPermit.UC.ItemDescription)
                                                                    ' Every description added here is tagged GDS. This
                                                                    ' method produces no other description type.
                                                                    objTranshipmentMovement.Items(intCommoCount).ItemDescriptions(intItemCMCount).DescriptionType = "GDS"
                                                                    objTranshipmentMovement.Items(intCommoCount).ItemDescriptions(intItemCMCount).JobNumber = strJobNumber
                                                                    objTranshipmentMovement.Items(intCommoCount).ItemDescriptions(intItemCMCount).CRNumber = strCRNumber
                                                                    objTranshipmentMovement.Items(intCommoCount).ItemDescriptions(intItemCMCount).UserID = strUserID
                                                                    ' ItemNumber is the item's position in this list
                                                                    ' plus one, not the ItemSequenceNumeric value, so it
                                                                    ' ties the description to the stored item by
                                                                    ' position.
                                                                    objTranshipmentMovement.Items(intCommoCount).ItemDescriptions(intItemCMCount).ItemNumber = intCommoCount + 1
                                                                    ' The eleven blocks that follow cut the trimmed text
                                                                    ' into consecutive 50-character pieces of a new
                                                                    ' description. Example: a 230-character text gives
                                                                    ' Description1 characters 1 to 50, Description2 51
                                                                    ' to 100, Description3 101 to 150, Description4 151
                                                                    ' to 200 and Description5 201 to 230, with the other
                                                                    ' slots left unset.
                                                                    If Len(objTranshipmentMovement.Items(intCommoCount).ItemDescriptions(intItemCMCount).Description1) <= 0 Then
                                                                        ' SequenceNumber is written again in each slot
                                                                        ' block, always with the same value: the
                                                                        ' description's position in the item plus one.
                                                                        objTranshipmentMovement.Items(intCommoCount).ItemDescriptions(intItemCMCount).SequenceNumber = intItemCMCount + 1
                                                                        ' Description1 holds characters 1 to 50 of the
                                                                        ' trimmed text. A 120-character description puts
                                                                        ' characters 1 to 50 here and the rest into the
                                                                        ' following 50-character slots. Text past character
                                                                        ' 550 goes into none of the eleven slots.
                                                                        If Len(childNode_L2.InnerText.Trim) > 50 Then
                                                                            objTranshipmentMovement.Items(intCommoCount).ItemDescriptions(intItemCMCount).Description1 = Mid(childNode_L2.InnerText.Trim, 1, 50)
                                                                        Else
                                                                            objTranshipmentMovement.Items(intCommoCount).ItemDescriptions(intItemCMCount).Description1 = childNode_L2.InnerText.Trim
                                                                        End If
                                                                    End If
                                                                    ' Description2 is filled only when the text is
                                                                    ' longer than 50 characters. A short description
                                                                    ' leaves it unset.
                                                                    If Len(objTranshipmentMovement.Items(intCommoCount).ItemDescriptions(intItemCMCount).Description2) <= 0 Then
                                                                        objTranshipmentMovement.Items(intCommoCount).ItemDescriptions(intItemCMCount).SequenceNumber = intItemCMCount + 1
                                                                        If Len(childNode_L2.InnerText.Trim) > 50 Then
                                                                            ' Mid takes up to 50 characters starting at position
                                                                            ' 51. A shorter remainder is returned as it is,
                                                                            ' without error.
                                                                            objTranshipmentMovement.Items(intCommoCount).ItemDescriptions(intItemCMCount).Description2 = Mid(childNode_L2.InnerText.Trim, 51, 50)
                                                                        End If
                                                                    End If
                                                                    ' Third slot: filled only past 100 characters,
                                                                    ' starting at position 101.
                                                                    If Len(objTranshipmentMovement.Items(intCommoCount).ItemDescriptions(intItemCMCount).Description3) <= 0 Then
                                                                        objTranshipmentMovement.Items(intCommoCount).ItemDescriptions(intItemCMCount).SequenceNumber = intItemCMCount + 1
                                                                        If Len(childNode_L2.InnerText.Trim) > 100 Then
                                                                            objTranshipmentMovement.Items(intCommoCount).ItemDescriptions(intItemCMCount).Description3 = Mid(childNode_L2.InnerText.Trim, 101, 50)
                                                                        End If
                                                                    End If
                                                                    ' Fourth slot: characters 151 to 200, filled only
                                                                    ' when the text is longer than 150 characters.
                                                                    If Len(objTranshipmentMovement.Items(intCommoCount).ItemDescriptions(intItemCMCount).Description4) <= 0 Then
                                                                        objTranshipmentMovement.Items(intCommoCount).ItemDescriptions(intItemCMCount).SequenceNumber = intItemCMCount + 1
                                                                        If Len(childNode_L2.InnerText.Trim) > 150 Then
                                                                            objTranshipmentMovement.Items(intCommoCount).ItemDescriptions(intItemCMCount).Description4 = Mid(childNode_L2.InnerText.Trim, 151, 50)
                                                                        End If
                                                                    End If
                                                                    ' Fifth slot: characters 201 to 250.
                                                                    If Len(objTranshipmentMovement.Items(intCommoCount).ItemDescriptions(intItemCMCount).Description5) <= 0 Then
                                                                        objTranshipmentMovement.Items(intCommoCount).ItemDescriptions(intItemCMCount).SequenceNumber = intItemCMCount + 1
                                                                        If Len(childNode_L2.InnerText.Trim) > 200 Then
                                                                            objTranshipmentMovement.Items(intCommoCount).ItemDescriptions(intItemCMCount).Description5 = Mid(childNode_L2.InnerText.Trim, 201, 50)
                                                                        End If
                                                                    End If

                                                                    ' Sixth slot: characters 251 to 300.
                                                                    If Len(objTranshipmentMovement.Items(intCommoCount).ItemDescriptions(intItemCMCount).Description6) <= 0 Then
                                                                        objTranshipmentMovement.Items(intCommoCount).ItemDescriptions(intItemCMCount).SequenceNumber = intItemCMCount + 1
                                                                        If Len(childNode_L2.InnerText.Trim) > 250 Then
                                                                            objTranshipmentMovement.Items(intCommoCount).ItemDescriptions(intItemCMCount).Description6 = Mid(childNode_L2.InnerText.Trim, 251, 50)
                                                                        End If
                                                                    End If
                                                                    ' Seventh slot: characters 301 to 350.
                                                                    If Len(objTranshipmentMovement.Items(intCommoCount).ItemDescriptions(intItemCMCount).Description7) <= 0 Then
                                                                        objTranshipmentMovement.Items(intCommoCount).ItemDescriptions(intItemCMCount).SequenceNumber = intItemCMCount + 1
                                                                        If Len(childNode_L2.InnerText.Trim) > 300 Then
                                                                            objTranshipmentMovement.Items(intCommoCount).ItemDescriptions(intItemCMCount).Description7 = Mid(childNode_L2.InnerText.Trim, 301, 50)
                                                                        End If
                                                                    End If
                                                                    ' Eighth slot: characters 351 to 400.
                                                                    If Len(objTranshipmentMovement.Items(intCommoCount).ItemDescriptions(intItemCMCount).Description8) <= 0 Then
                                                                        objTranshipmentMovement.Items(intCommoCount).ItemDescriptions(intItemCMCount).SequenceNumber = intItemCMCount + 1
                                                                        If Len(childNode_L2.InnerText.Trim) > 350 Then
                                                                            objTranshipmentMovement.Items(intCommoCount).ItemDescriptions(intItemCMCount).Description8 = Mid(childNode_L2.InnerText.Trim, 351, 50)
                                                                        End If
                                                                    End If
                                                                    ' Ninth slot: characters 401 to 450.
                                                                    If Len(objTranshipmentMovement.Items(intCommoCount).ItemDescriptions(intItemCMCount).Description9) <= 0 Then
                                                                        objTranshipmentMovement.Items(intCommoCount).ItemDescriptions(intItemCMCount).SequenceNumber = intItemCMCount + 1
                                                                        If Len(childNode_L2.InnerText.Trim) > 400 Then
                                                                            objTranshipmentMovement.Items(intCommoCount).ItemDescriptions(intItemCMCount).Description9 = Mid(childNode_L2.InnerText.Trim, 401, 50)
                                                                        End If
                                                                    End If
                                                                    ' Tenth slot: characters 451 to 500.
                                                                    If Len(objTranshipmentMovement.Items(intCommoCount).ItemDescriptions(intItemCMCount).Description10) <= 0 Then
                                                                        objTranshipmentMovement.Items(intCommoCount).ItemDescriptions(intItemCMCount).SequenceNumber = intItemCMCount + 1
                                                                        If Len(childNode_L2.InnerText.Trim) > 450 Then
                                                                            objTranshipmentMovement.Items(intCommoCount).ItemDescriptions(intItemCMCount).Description10 = Mid(childNode_L2.InnerText.Trim, 451, 50)
                                                                        End If
                                                                    End If
                                                                    ' Eleventh and last slot: characters 501 to 550.
                                                                    If Len(objTranshipmentMovement.Items(intCommoCount).ItemDescriptions(intItemCMCount).Description11) <= 0 Then
                                                                        objTranshipmentMovement.Items(intCommoCount).ItemDescriptions(intItemCMCount).SequenceNumber = intItemCMCount + 1
                                                                        If Len(childNode_L2.InnerText.Trim) > 500 Then
                                                                            objTranshipmentMovement.Items(intCommoCount).ItemDescriptions(intItemCMCount).Description11 = Mid(childNode_L2.InnerText.Trim, 501, 50)
                                                                        End If
                                                                    End If
                                                                    ' Advanced once per GoodsDescription. A second
                                                                    ' description in the same item is added at the next
                                                                    ' index with SequenceNumber 2.
                                                                    intItemCMCount = intItemCMCount + 1
                                                                ' ItemQuantity groups up to four quantity elements,
                                                                ' each read into its own item property.
                                                                Case "ItemQuantity"
                                                                    ' Iterating the element walks its child nodes, the
                                                                    ' individual quantity elements.
                                                                    For Each childNode_L3 As XmlNode In childNode_L2
                                                                        Dim childNodes_L4 As XmlNodeList = childNode_L3.ChildNodes
                                                                        strName = childNode_L3.Name
                                                                        If strName <> "#text" Then
                                                                            Select Case strName
                                                                                Case "HarmonizedSystemQuantity"
                                                                                    ' Quantities are parsed as Double with the current
                                                                                    ' thread culture. The unit is taken only from the
                                                                                    ' first attribute, and only when that attribute is
                                                                                    ' named unitCode. If unitCode comes second, or the
                                                                                    ' element has no attributes at all, the UOM stays
                                                                                    ' unset.
                                                                                    objTranshipmentMovement.Items(intCommoCount).ItemQuantity = Convert.ToDouble(childNode_L3.InnerText.Trim)
                                                                                    ' Example: an element whose only attribute is
                                                                                    ' unitCode stores that value as ItemUOM. If another
                                                                                    ' attribute is written before unitCode, ItemUOM is
                                                                                    ' left as it was.
                                                                                    If childNode_L3.Attributes.Count > 0 AndAlso childNode_L3.Attributes.Item(0).Name = "unitCode" Then
                                                                                        objTranshipmentMovement.Items(intCommoCount).ItemUOM = childNode_L3.Attributes.Item(0).Value
                                                                                    End If
                                                                                Case "TotalDutiableQuantity"
                                                                                    ' Same first-attribute rule as the quantity above. A
                                                                                    ' second attribute named unitCode is never looked
                                                                                    ' at.
                                                                                    objTranshipmentMovement.Items(intCommoCount).TotalDutiableQuantity = Convert.ToDouble(childNode_L3.InnerText.Trim)
                                                                                    If childNode_L3.Attributes.Count > 0 AndAlso childNode_L3.Attributes.Item(0).Name = "unitCode" Then
                                                                                        objTranshipmentMovement.Items(intCommoCount).TotalDutiableUOM = childNode_L3.Attributes.Item(0).Value
                                                                                    End If
                                                                                Case "DutiableQuantity"
                                                                                    ' The dutiable quantity follows the same Double
                                                                                    ' parse and first-attribute unit rule as the other
                                                                                    ' quantities.
                                                                                    objTranshipmentMovement.Items(intCommoCount).DutiableQuantity = Convert.ToDouble(childNode_L3.InnerText.Trim)
                                                                                    If childNode_L3.Attributes.Count > 0 AndAlso childNode_L3.Attributes.Item(0).Name = "unitCode" Then
                                                                                        objTranshipmentMovement.Items(intCommoCount).DutiableUOM = childNode_L3.Attributes.Item(0).Value
                                                                                    End If
                                                                                Case "AlcoholPercent"
                                                                                    ' No unit is read for the alcohol percentage. Only
                                                                                    ' the number is stored, parsed with the current
                                                                                    ' culture.
                                                                                    objTranshipmentMovement.Items(intCommoCount).AlcoholPercentQuantity = Convert.ToDouble(childNode_L3.InnerText.Trim)
                                                                            End Select
                                                                        End If
                                                                    Next
                                                                Case "OriginCountry"
                                                                    ' A repeated OriginCountry overwrites the earlier
                                                                    ' value.
                                                                    objTranshipmentMovement.Items(intCommoCount).CountryOrigin = childNode_L2.InnerText.Trim
                                                                Case "TransactionValue"
                                                                    ' There is no #text check at this level; text nodes
                                                                    ' match no Case.
                                                                    For Each childNode_L3 As XmlNode In childNode_L2
                                                                        Dim childNodes_L4 As XmlNodeList = childNode_L3.ChildNodes
                                                                        strName = childNode_L3.Name
                                                                        ' TransactionValue children split into two direct
                                                                        ' amounts and two nested groups, the unit price and
                                                                        ' the optional charge.
                                                                        Select Case strName
                                                                            Case "ItemCIFFOBValue"
                                                                                ' The CIF/FOB and last selling price values are
                                                                                ' parsed as Double with the current culture. An
                                                                                ' empty element throws FormatException.
                                                                                objTranshipmentMovement.Items(intCommoCount).CIFFOBAmount = Convert.ToDouble(childNode_L3.InnerText.Trim)
                                                                            Case "LastSellingPriceValue"
                                                                                ' LastSellingPriceValue is read from the element's
                                                                                ' own text. Its attributes are not looked at.
                                                                                objTranshipmentMovement.Items(intCommoCount).LastSellingPriceAmount = Convert.ToDouble(childNode_L3.InnerText.Trim)
                                                                            Case "UnitPriceValue"
                                                                                ' UnitPriceValue holds an Amount, with its currency
                                                                                ' attribute, and an ExchangeRate. The two are stored
                                                                                ' separately.
                                                                                For Each childNode_L4 As XmlNode In childNode_L3
                                                                                    Dim childNodes_L5 As XmlNodeList = childNode_L4.ChildNodes
                                                                                    strName = childNode_L4.Name
                                                                                    If strName <> "#text" Then
                                                                                        Select Case strName
                                                                                            ' The Amount text is parsed as Double before the
                                                                                            ' currency test. A non-numeric amount therefore ends
                                                                                            ' the parse even when its currency is valid.
                                                                                            Case "Amount"
                                                                                                objTranshipmentMovement.Items(intCommoCount).UnitPriceAmount = Convert.ToDouble(childNode_L4.InnerText.Trim)
                                                                                                ' The currency is read only from the first
                                                                                                ' attribute, and only when it is named currencyID.
                                                                                                ' An Amount element without attributes leaves it
                                                                                                ' unset.
                                                                                                If childNode_L4.Attributes.Count > 0 AndAlso childNode_L4.Attributes.Item(0).Name = "currencyID" Then
                                                                                                    objTranshipmentMovement.Items(intCommoCount).UnitPriceCurrencyCode = childNode_L4.Attributes.Item(0).Value
                                                                                                End If
                                                                                            Case "ExchangeRate"
                                                                                                ' The exchange rate is parsed with the current
                                                                                                ' culture, the same as the amounts.
                                                                                                objTranshipmentMovement.Items(intCommoCount).UnitPriceExchangeRate = Convert.ToDouble(childNode_L4.InnerText.Trim)
                                                                                        End Select
                                                                                    End If
                                                                                Next
                                                                            Case "OptionalItemCharge"
                                                                                ' OptionalItemCharge follows the same Amount and
                                                                                ' ExchangeRate layout as UnitPriceValue.
                                                                                For Each childNode_L4 As XmlNode In childNode_L3
                                                                                    Dim childNodes_L5 As XmlNodeList = childNode_L4.ChildNodes
                                                                                    strName = childNode_L4.Name
                                                                                    If strName <> "#text" Then
                                                                                        Select Case strName
                                                                                            ' The charge amount is parsed first. Its currency is
                                                                                            ' then read from the first attribute if that
                                                                                            ' attribute is named currencyID.
                                                                                            Case "Amount"
                                                                                                objTranshipmentMovement.Items(intCommoCount).OptionalItemChargeAmount = Convert.ToDouble(childNode_L4.InnerText.Trim)
                                                                                                ' Same first-attribute rule as the unit price
                                                                                                ' amount. The exchange rate below is a separate
                                                                                                ' element and is stored independently of the
                                                                                                ' currency.
                                                                                                If childNode_L4.Attributes.Count > 0 AndAlso childNode_L4.Attributes.Item(0).Name = "currencyID" Then
                                                                                                    objTranshipmentMovement.Items(intCommoCount).OptionalItemChargeCurrencyCode = childNode_L4.Attributes.Item(0).Value
                                                                                                End If
                                                                                            Case "ExchangeRate"
                                                                                                ' The charge's exchange rate is parsed as Double
                                                                                                ' with the current culture. An empty element throws
                                                                                                ' and reports Field:ExchangeRate.
                                                                                                objTranshipmentMovement.Items(intCommoCount).OptionalItemChargeExchangeRate = Convert.ToDouble(childNode_L4.InnerText.Trim)
                                                                                        End Select
                                                                                    End If
                                                                                Next
                                                                        End Select
                                                                    Next
                                                                Case "CASCProduct"
                                                                    ' At most five CASCProduct entries per item. A sixth
                                                                    ' and later are skipped whole, children included.
                                                                    ' The count restarts at 0 for each new item.
                                                                    If intCASCGenCount < 5 Then
                                                                        ' Added before its children are read. A product with
                                                                        ' no recognised children still appears, with its
                                                                        ' identifiers and numbers set.
                                                                        objTranshipmentMovement.Items(intCommoCount).ItemCASCProducts.Add(New TradEPermit.UC.ItemCASCProduct)
                                                                        ' The product is stamped with the same job, CR and
                                                                        ' user values as the item.
                                                                        objTranshipmentMovement.Items(intCommoCount).ItemCASCProducts(intCASCGenCount).JobNumber = strJobNumber
                                                                        objTranshipmentMovement.Items(intCommoCount).ItemCASCProducts(intCASCGenCount).CRNumber = strCRNumber
                                                                        objTranshipmentMovement.Items(intCommoCount).ItemCASCProducts(intCASCGenCount).UserID = strUserID
                                                                        ' SequenceNumber counts products within the item
                                                                        ' from 1, and ItemNumber links the product to the
                                                                        ' item by position.
                                                                        objTranshipmentMovement.Items(intCommoCount).ItemCASCProducts(intCASCGenCount).SequenceNumber = intCASCGenCount + 1
                                                                        objTranshipmentMovement.Items(intCommoCount).ItemCASCProducts(intCASCGenCount).ItemNumber = intCommoCount + 1
                                                                        ' Walks the product's children. The product code
                                                                        ' should come before AdditionalCASCIdentification in
                                                                        ' the document, because each additional entry copies
                                                                        ' the code as it stands at that moment.
                                                                        For Each childNode_L3 As XmlNode In childNode_L2
                                                                            Dim childNodes_L4 As XmlNodeList = childNode_L3.ChildNodes
                                                                            strName = childNode_L3.Name
                                                                            If strName <> "#text" Then
                                                                                Select Case strName
                                                                                    Case "CASCProductCode"
                                                                                        ' The product code is stored as trimmed text; a
                                                                                        ' repeated child overwrites.
                                                                                        objTranshipmentMovement.Items(intCommoCount).ItemCASCProducts(intCASCGenCount).CASCProductCode = childNode_L3.InnerText.Trim
                                                                                    Case "CASCProductQuantity"
                                                                                        ' The product quantity is parsed as Double with the
                                                                                        ' current culture.
                                                                                        objTranshipmentMovement.Items(intCommoCount).ItemCASCProducts(intCASCGenCount).CASCProductQuantity = Convert.ToDouble(childNode_L3.InnerText.Trim)
                                                                                        ' Product quantity unit follows the same rule: first
                                                                                        ' attribute only, named unitCode, and an element
                                                                                        ' without attributes leaves it unset.
                                                                                        If childNode_L3.Attributes.Count > 0 AndAlso childNode_L3.Attributes.Item(0).Name = "unitCode" Then
                                                                                            objTranshipmentMovement.Items(intCommoCount).ItemCASCProducts(intCASCGenCount).CASCProductUOM = childNode_L3.Attributes.Item(0).Value
                                                                                        End If
                                                                                    ' Each AdditionalCASCIdentification adds one entry
                                                                                    ' under the current product, up to 50 per product.
                                                                                    Case "AdditionalCASCIdentification"
                                                                                        ' Entries past the 50th under one product are
                                                                                        ' skipped, children included.
                                                                                        If intCASCAddiCount < 50 Then
                                                                                            ' Added before its children are read. An element
                                                                                            ' with no child nodes adds an entry whose
                                                                                            ' identifiers and numbers are never set, because
                                                                                            ' those are written only inside the loop below.
                                                                                            objTranshipmentMovement.Items(intCommoCount).ItemCASCProducts(intCASCGenCount).ItemCASCProductAdditionals.Add(New TradEPermit.UC.ItemCASCProductAdditional)
                                                                                            For Each childNode_L4 As XmlNode In childNode_L3
                                                                                                Dim childNodes_L5 As XmlNodeList = childNode_L4.ChildNodes
                                                                                                strName = childNode_L4.Name
                                                                                                ' The link fields are written on every child node,
                                                                                                ' text nodes included, before the name test, with
                                                                                                ' the same values each time.
                                                                                                objTranshipmentMovement.Items(intCommoCount).ItemCASCProducts(intCASCGenCount).ItemCASCProductAdditionals(intCASCAddiCount).JobNumber = strJobNumber
                                                                                                objTranshipmentMovement.Items(intCommoCount).ItemCASCProducts(intCASCGenCount).ItemCASCProductAdditionals(intCASCAddiCount).CRNumber = strCRNumber
                                                                                                objTranshipmentMovement.Items(intCommoCount).ItemCASCProducts(intCASCGenCount).ItemCASCProductAdditionals(intCASCAddiCount).UserID = strUserID
                                                                                                objTranshipmentMovement.Items(intCommoCount).ItemCASCProducts(intCASCGenCount).ItemCASCProductAdditionals(intCASCAddiCount).ItemNumber = intCommoCount + 1
                                                                                                ' SequenceNumber is the parent product's number,
                                                                                                ' which ties the entry to that product.
                                                                                                ' AdditionalSequenceNumber counts entries within the
                                                                                                ' product.
                                                                                                objTranshipmentMovement.Items(intCommoCount).ItemCASCProducts(intCASCGenCount).ItemCASCProductAdditionals(intCASCAddiCount).SequenceNumber = intCASCGenCount + 1
                                                                                                objTranshipmentMovement.Items(intCommoCount).ItemCASCProducts(intCASCGenCount).ItemCASCProductAdditionals(intCASCAddiCount).AdditionalSequenceNumber = intCASCAddiCount + 1
                                                                                                ' The product code is copied from the parent as it
                                                                                                ' stands when this child is read. It therefore
                                                                                                ' reflects only a CASCProductCode that appeared
                                                                                                ' earlier in the document.
                                                                                                objTranshipmentMovement.Items(intCommoCount).ItemCASCProducts(intCASCGenCount).ItemCASCProductAdditionals(intCASCAddiCount).CASCProductCode = objTranshipmentMovement.Items(intCommoCount).ItemCASCProducts(intCASCGenCount).CASCProductCode.Trim
                                                                                                If strName <> "#text" Then
                                                                                                    Select Case strName
                                                                                                        Case "CASCCodeOne"
                                                                                                            ' The three codes are copied as trimmed text. A
                                                                                                            ' repeated code overwrites the earlier one.
                                                                                                            objTranshipmentMovement.Items(intCommoCount).ItemCASCProducts(intCASCGenCount).ItemCASCProductAdditionals(intCASCAddiCount).CASCCodeOne = childNode_L4.InnerText.Trim
                                                                                                        Case "CASCCodeTwo"
                                                                                                            objTranshipmentMovement.Items(intCommoCount).ItemCASCProducts(intCASCGenCount).ItemCASCProductAdditionals(intCASCAddiCount).CASCCodeTwo = childNode_L4.InnerText.Trim
                                                                                                        Case "CASCCodeThree"
                                                                                                            objTranshipmentMovement.Items(intCommoCount).ItemCASCProducts(intCASCGenCount).ItemCASCProductAdditionals(intCASCAddiCount).CASCCodeThree = childNode_L4.InnerText.Trim
                                                                                                    End Select
                                                                                                End If
                                                                                            Next
                                                                                            ' Advanced after the entry's children are read, so
                                                                                            ' the next additional entry goes to the next index.
                                                                                            intCASCAddiCount = intCASCAddiCount + 1
                                                                                        End If
                                                                                    Case "EndUseDescription"
                                                                                        ' The end use goes to the additional identification read
                                                                                        ' just before it.
                                                                                        For Each childNode_L4 As XmlNode In childNode_L3
                                                                                            ' No #text test here. The name comparison below
                                                                                            ' already skips text nodes.
                                                                                            strName = childNode_L4.Name
                                                                                            ' An EndUseLine is attached to the most recent
                                                                                            ' additional entry. With no additional entry yet
                                                                                            ' under this product, intCASCAddiCount is 0 and the
                                                                                            ' line is ignored.
                                                                                            If strName.Equals("EndUseLine") AndAlso intCASCAddiCount > 0 Then
                                                                                                ' Only the first non-empty EndUseLine is kept. An
                                                                                                ' empty one does not claim the slot, and later lines
                                                                                                ' are dropped once it holds text.
                                                                                                If Len(objTranshipmentMovement.Items(intCommoCount).ItemCASCProducts(intCASCGenCount).ItemCASCProductAdditionals(intCASCAddiCount - 1).EndUseDescription1) <= 0 Then
                                                                                                    objTranshipmentMovement.Items(intCommoCount).ItemCASCProducts(intCASCGenCount).ItemCASCProductAdditionals(intCASCAddiCount - 1).EndUseDescription1 = childNode_L4.InnerText.Trim
                                                                                                End If
                                                                                            End If
                                                                                        Next
                                                                                End Select
                                                                            End If
                                                                        Next
                                                                        ' Cleared after each product, so the next product's
                                                                        ' additional entries number from 1.
                                                                        intCASCAddiCount = 0
                                                                        ' Advanced only for stored products. The sixth and
                                                                        ' later products never reach this point.
                                                                        intCASCGenCount = intCASCGenCount + 1
                                                                    End If
                                                                Case "BrandName"
                                                                    ' Brand and model are stored as trimmed text.
                                                                    objTranshipmentMovement.Items(intCommoCount).BrandName = childNode_L2.InnerText.Trim
                                                                Case "ModelDescription"
                                                                    ' The model description is copied whole, with no
                                                                    ' 50-character split like the one GoodsDescription
                                                                    ' gets.
                                                                    objTranshipmentMovement.Items(intCommoCount).ModelDescription = childNode_L2.InnerText.Trim
                                                                Case "DangerousGoodsIndicator"
                                                                    ' Only the exact text true sets Y. True, 1 or false
                                                                    ' leave the indicator at whatever value it already
                                                                    ' had. This is unlike DeclarationIndicator, which
                                                                    ' Convert.ToBoolean reads without regard to letter
                                                                    ' case.
                                                                    If childNode_L2.InnerText.Trim = "true" Then objTranshipmentMovement.Items(intCommoCount).DangerousGoodsIndicator = "Y"
                                                                Case "PackingDescription"
                                                                    ' Each pack level is read independently, and a
                                                                    ' repeated level overwrites the earlier value.
                                                                    For Each childNode_L3 As XmlNode In childNode_L2
                                                                        'Loop 3rd level children.
                                                                        strName = childNode_L3.Name
                                                                        If strName <> "#text" Then
                                                                            Select Case strName
                                                                                Case "OuterPackQuantity"
                                                                                    ' Pack quantities are parsed as Int32, so a
                                                                                    ' fractional count such as 2.5 throws
                                                                                    ' FormatException. The unit follows the same
                                                                                    ' first-attribute unitCode rule as the item
                                                                                    ' quantities.
                                                                                    objTranshipmentMovement.Items(intCommoCount).OuterPackQuantity = Convert.ToInt32(childNode_L3.InnerText.Trim)
                                                                                    If childNode_L3.Attributes.Count > 0 AndAlso childNode_L3.Attributes.Item(0).Name = "unitCode" Then
                                                                                        objTranshipmentMovement.Items(intCommoCount).OuterPackUOM = childNode_L3.Attributes.Item(0).Value
                                                                                    End If
                                                                                Case "InPackQuantity"
                                                                                    ' The in-pack quantity uses an Int32 parse and the
                                                                                    ' first-attribute unitCode rule, the same as the
                                                                                    ' outer pack.
                                                                                    objTranshipmentMovement.Items(intCommoCount).InPackQuantity = Convert.ToInt32(childNode_L3.InnerText.Trim)
                                                                                    If childNode_L3.Attributes.Count > 0 AndAlso childNode_L3.Attributes.Item(0).Name = "unitCode" Then
                                                                                        objTranshipmentMovement.Items(intCommoCount).InPackUOM = childNode_L3.Attributes.Item(0).Value
                                                                                    End If
                                                                                Case "InnerPackQuantity"
                                                                                    ' The inner pack follows the same Int32 parse and
                                                                                    ' unit rule.
                                                                                    objTranshipmentMovement.Items(intCommoCount).InnerPackQuantity = Convert.ToInt32(childNode_L3.InnerText.Trim)
                                                                                    If childNode_L3.Attributes.Count > 0 AndAlso childNode_L3.Attributes.Item(0).Name = "unitCode" Then
                                                                                        objTranshipmentMovement.Items(intCommoCount).InnerPackUOM = childNode_L3.Attributes.Item(0).Value
                                                                                    End If
                                                                                Case "InmostPackQuantity"
                                                                                    ' The inmost pack follows the same Int32 parse and
                                                                                    ' unit rule.
                                                                                    objTranshipmentMovement.Items(intCommoCount).InmostPackQuantity = Convert.ToInt32(childNode_L3.InnerText.Trim)
                                                                                    If childNode_L3.Attributes.Count > 0 AndAlso childNode_L3.Attributes.Item(0).Name = "unitCode" Then
                                                                                        objTranshipmentMovement.Items(intCommoCount).InmostPackUOM = childNode_L3.Attributes.Item(0).Value
                                                                                    End If
                                                                            End Select
                                                                        End If
                                                                    Next
                                                                ' Each ShippingMarks child adds its own marks entry.
                                                                ' Other children are skipped.
                                                                Case "ShippingMarksInformation"
                                                                    For Each childNode_L3 As XmlNode In childNode_L2
                                                                        'Loop 3rd level children.
                                                                        strName = childNode_L3.Name
                                                                        If strName <> "#text" Then
                                                                            Select Case strName
                                                                                Case "ShippingMarks"
                                                                                    ' Each ShippingMarks child adds one marks entry,
                                                                                    ' tied to the item by position through ItemNumber.
                                                                                    objTranshipmentMovement.Items(intCommoCount).ItemMarksAndNumbers.Add(New TradEPermit.UC.ItemMarksAndNumbers)
                                                                                    ' The marks entry carries the job, CR and user
                                                                                    ' values passed to the method.
                                                                                    objTranshipmentMovement.Items(intCommoCount).ItemMarksAndNumbers(intMMCount).JobNumber = strJobNumber
                                                                                    objTranshipmentMovement.Items(intCommoCount).ItemMarksAndNumbers(intMMCount).CRNumber = strCRNumber
                                                                                    objTranshipmentMovement.Items(intCommoCount).ItemMarksAndNumbers(intMMCount).UserID = strUserID
                                                                                    objTranshipmentMovement.Items(intCommoCount).ItemMarksAndNumbers(intMMCount).ItemNumber = intCommoCount + 1
                                                                                    ' Marks are numbered from 1 within the item, in
                                                                                    ' document order. The counter is cleared when the
                                                                                    ' item finishes.
                                                                                    objTranshipmentMovement.Items(intCommoCount).ItemMarksAndNumbers(intMMCount).SequenceNumber = intMMCount + 1
                                                                                    ' The marks text is stored whole, without the
                                                                                    ' 50-character split used for descriptions.
                                                                                    objTranshipmentMovement.Items(intCommoCount).ItemMarksAndNumbers(intMMCount).MarksAndNumbers = childNode_L3.InnerText.Trim
                                                                                    ' Advanced so the next ShippingMarks in this item
                                                                                    ' lands at the next index.
                                                                                    intMMCount = intMMCount + 1
                                                                            End Select
                                                                        End If
                                                                    Next
                                                                Case "LotIdentification"
                                                                    ' Lot numbers and marking are stored as text; a
                                                                    ' repeated child keeps the last value.
                                                                    For Each childNode_L3 As XmlNode In childNode_L2
                                                                        'Loop 3rd level children.
                                                                        strName = childNode_L3.Name
                                                                        ' No #text test. Text nodes match no Case.
                                                                        Select Case strName
                                                                            Case "CurrentLotNumber"
                                                                                objTranshipmentMovement.Items(intCommoCount).CurrentLotNumber = childNode_L3.InnerText.Trim
                                                                            Case "PreviousLotNumber"
                                                                                objTranshipmentMovement.Items(intCommoCount).PreviousLotNumber = childNode_L3.InnerText.Trim
                                                                            Case "Marking"
                                                                                objTranshipmentMovement.Items(intCommoCount).Marking = childNode_L3.InnerText.Trim
                                                                        End Select
                                                                    Next
                                                                Case "InMAWBOUCROBLNumber"
                                                                    ' The in and out bill numbers are stored as given,
                                                                    ' without checks against the transport legs.
                                                                    objTranshipmentMovement.Items(intCommoCount).InMAWBOUCROBLNumber = childNode_L2.InnerText.Trim
                                                                Case "OutMAWBOUCROBLNumber"
                                                                    ' The outward master bill number is stored as given.
                                                                    objTranshipmentMovement.Items(intCommoCount).OutMAWBOUCROBLNumber = childNode_L2.InnerText.Trim
                                                                Case "InHAWBHUCRHBLNumber"
                                                                    ' The inward house bill number is stored as given.
                                                                    objTranshipmentMovement.Items(intCommoCount).InHAWBHUCRHBLNumber = childNode_L2.InnerText.Trim
                                                                Case "OutHAWBHUCRHBLNumber"
                                                                    ' The outward house bill number is stored as given.
                                                                    objTranshipmentMovement.Items(intCommoCount).OutHAWBHUCRHBLNumber = childNode_L2.InnerText.Trim
                                                                ' EngineCapacity is read from the item's own child
                                                                ' element rather than from a nested group.
                                                                Case "EngineCapacity"
                                                                    ' Parsed as Double with the current culture. An
                                                                    ' empty element throws and reports
                                                                    ' Field:EngineCapacity.
                                                                    objTranshipmentMovement.Items(intCommoCount).EngineCapacityValue = Convert.ToDouble(childNode_L2.InnerText.Trim)
                                                                    ' The engine capacity unit is read from the first
                                                                    ' attribute when it is named unitCode. An
                                                                    ' EngineCapacity element without attributes leaves
                                                                    ' it unset.
                                                                    If childNode_L2.Attributes.Count > 0 AndAlso childNode_L2.Attributes.Item(0).Name = "unitCode" Then
                                                                        objTranshipmentMovement.Items(intCommoCount).EngineCapacityCode = childNode_L2.Attributes.Item(0).Value
                                                                    End If
                                                            End Select
                                                        End If
                                                    Next
                                                    ' Per-item counters are cleared only after an item
                                                    ' is stored, so descriptions, products and marks
                                                    ' number from 1 again in the next item. A skipped
                                                    ' item beyond the cap never reaches this point.
                                                    intCommoCount = intCommoCount + 1
                                                    intCASCGenCount = 0
                                                    intMMCount = 0
                                                    intItemCMCount = 0
                                                    intCASCAddiCount = 0
                                                End If
                                            ' Summary children have no limit on repeats; a later
                                            ' value overwrites an earlier one.
                                            Case "Summary"
                                                ' Walks Summary's direct children. Any element other
                                                ' than the four below is ignored.
                                                For Each childNode_L2 As XmlNode In childNode_L1
                                                    Dim childNodes_L3 As XmlNodeList = childNode_L2.ChildNodes
                                                    strName = childNode_L2.Name
                                                    If strName <> "#text" Then
                                                        Select Case strName
                                                            Case "NumberOfItems"
                                                                ' Summary values are copied as given, and nothing
                                                                ' here checks them against the items read.
                                                                ' NumberOfItems must be a whole number; the totals
                                                                ' are parsed as Double with the current culture.
                                                                objTranshipmentMovement.Summary.NumberOfItems = Convert.ToInt32(childNode_L2.InnerText.Trim)
                                                            Case "TotalCIFFOBValue"
                                                                ' The total CIF/FOB value is a Double, and no unit
                                                                ' or currency is read for it.
                                                                objTranshipmentMovement.Summary.TotalCIFFOBAmount = Convert.ToDouble(childNode_L2.InnerText.Trim)
                                                            Case "TotalOuterPack"
                                                                ' TotalOuterPack is parsed as Double, unlike the
                                                                ' item pack quantities, which are Int32.
                                                                objTranshipmentMovement.Summary.TotalOuterPackValue = Convert.ToDouble(childNode_L2.InnerText.Trim)
                                                                ' TotalOuterPack and TotalGrossWeight take their
                                                                ' unit from the first attribute only, under the same
                                                                ' unitCode rule as the item quantities.
                                                                If childNode_L2.Attributes.Count > 0 AndAlso childNode_L2.Attributes.Item(0).Name = "unitCode" Then
                                                                    objTranshipmentMovement.Summary.TotalOuterPackUOM = childNode_L2.Attributes.Item(0).Value
                                                                End If
                                                            Case "TotalGrossWeight"
                                                                ' The gross weight is parsed as Double with the
                                                                ' current culture.
                                                                objTranshipmentMovement.Summary.TotalGrossWeightValue = Convert.ToDouble(childNode_L2.InnerText.Trim)
                                                                If childNode_L2.Attributes.Count > 0 AndAlso childNode_L2.Attributes.Item(0).Name = "unitCode" Then
                                                                    objTranshipmentMovement.Summary.TotalGrossWeightUOM = childNode_L2.Attributes.Item(0).Value
                                                                End If
                                                        End Select
                                                    End If
                                                Next
                                        End Select
                                    End If
                                Next
                                ' Only the equipment counter is cleared between
                                ' TranshipmentMovement nodes. The item, supporting document
                                ' and licence counters carry on, so their caps (50 items, 10
                                ' documents) apply to the whole element list taken together,
                                ' not to each node.
                                intItemLICount = 0
                        End Select
                    End If
                End If
            Next

            'Start assign Header properties here:
            objTranshipmentMovement.Header.MessageType = "TNPDEC"
            ' Runs after parsing, so DeclarantID equals strRecipientID even when the document
            ' has no Header element. The MessageType set just before it is also applied after
            ' parsing, so it replaces anything read from CommonAccessReference.
            objTranshipmentMovement.Header.DeclarantID = strRecipientID
            '=================================================
            'Trade Net Extended Properties
            '=================================================
            objTranshipmentMovement.TradeNetMessage.ReceivedInterchangeNumber = strPermitId
            ' TaskID is set to API only when a permit ID was passed in.
            ' ReceivedInterchangeNumber, set just before, takes strPermitId even when it is
            ' empty or Nothing.
            If Not String.IsNullOrEmpty(strPermitId) Then
                objTranshipmentMovement.TradeNetMessage.TaskID = "API"
            End If
            ' Overwrites the CommonAccessReference value read in the Header. Every message
            ' saved by this method therefore carries TNPDEC, whatever the document said.
            objTranshipmentMovement.TradeNetMessage.MessageType = "TNPDEC"
            objTranshipmentMovement.TradeNetMessage.MessageStatus = "I"
            ' DateTime.Now is local machine time, matching the Local kind given to
            ' SubmissionDatetime.
            objTranshipmentMovement.TradeNetMessage.DateCreated = DateTime.Now
            ' The print indicator is False on every message saved here.
            objTranshipmentMovement.TradeNetMessage.PermitPrintIndicator = False
            ' Save runs only after the whole document has parsed without an exception, so a
            ' failed parse stores nothing. The audit entry is written after Save. If
            ' Write_Audit_Trail throws, the permit is already saved, yet the function still
            ' returns False with an error text.
            objTranshipmentMovement.Save()
            ' A new Reports instance is created for the single audit write.
            Dim objReports As New Reports
            ' The audit text joins the job number and the fixed message type. Job number J1,
            ' for example, gives "Save Document References : J1/TNPDEC".
            objReports.Write_Audit_Trail(strCRNumber, strUserID, "CreateDeclaration - New", "Save Document References : " & strJobNumber & "/TNPDEC")
            ' The reference is released right after the audit call.
            objReports = Nothing

            ' Reached only when parsing, Save and the audit write have all returned without an
            ' exception.
            Return True
        Catch ex As Exception
            ' The Field part is strName, the last element name written before the exception. A
            ' FormatException from Convert.ToInt32 on an equipment SequenceNumeric therefore
            ' reports Field:SequenceNumeric. If Save or the audit call throws, parsing has
            ' already finished, and Field holds whichever element name was read last. After
            ' this text is built, control falls out of the Try and the function returns the
            ' Boolean default, False. vstrErrorMessage is written only here, so on success it
            ' keeps whatever the caller passed in.
            vstrErrorMessage = "JobNumber:" & strJobNumber & "; " & _
                               "Field:" & strName & "; " & _
                               "Error: " & ex.Message
        End Try
    End Function
End Class
