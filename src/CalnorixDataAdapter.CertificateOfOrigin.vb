Imports System.Data.SqlClient
Imports CalnoRix.Reports

Imports TradEConnect.Account
Imports TradEPermit.UC
Imports TradEConnect.PartyTrader
Imports TradEPermit.Cancel
Imports TradEPermit.InPayment
Imports TradEPermit.InNonPayment
Imports TradEPermit.Outward
Imports TradEPermit.TranshipmentMovement
Imports TradEPermit.Refund
Imports TradEPermit.CCP
Imports TradEPermit.InPaymentUpdate
Imports TradEPermit.InNonPaymentUpdate
Imports TradEPermit.OutwardUpdate
Imports TradEPermit.TranshipmentMovementUpdate
Imports TradEPermit.CertificateOfOrigin
Imports Newtonsoft.Json.Linq
Partial Public Class CalnorixDataAdapter



#Region "Save Certificate of Origin"

    ''' <summary>
    ''' Fills objCertificateOfOrigin from the nodes in xmlBase2, stamps the outgoing message fields,
    ''' saves it and writes one audit-trail entry. Only elements named CertificateOfOrigin are read;
    ''' any other node in xmlBase2 is passed over. The function returns True only when parsing, Save
    ''' and the audit write all complete. On any exception it returns its default of False, and
    ''' vstrErrorMessage carries the job number, the last element name visited and the exception
    ''' text. The collections on objCertificateOfOrigin are expected to start empty, because several
    ''' of them are addressed by a running counter rather than by Count - 1.
    ''' </summary>
    Private Function saveCertificateOfOrigin(ByRef objCertificateOfOrigin As TradEPermit.UC.CertificateOfOrigin, ByVal strPermitId As String, ByVal strUserID As String, ByVal strJobNumber As String, ByVal strCRNumber As String, ByVal strRecipientID As String, ByVal xmlBase2 As Xml.XmlNodeList, ByRef vstrErrorMessage As String) As Boolean

        ' Running counters. itemIndex and docIndex count across the whole input and enforce the
        ' caps of 50 items and 10 supporting documents. rowIndex is shared by CertificateDetail
        ' and Transport rows and is set back to 0 after each section. descriptionIndex and
        ' marksIndex count per item and are reset after each item. remarksIndex is never reset, so
        ' header remark numbering keeps running if more than one CertificateAdditionalInformation
        ' block appears.
        Dim itemIndex As Integer = 0
        Dim docIndex As Integer = 0
        Dim rowIndex As Integer = 0
        Dim descriptionIndex As Integer = 0
        Dim marksIndex As Integer = 0
        Dim remarksIndex As Integer = 0

        ' One variable serves every party kind. Each party branch assigns a new Party before
        ' filling it, so every entry added to Parties is a separate object. Nothing reads the
        ' variable before the first party element assigns it.
        Dim partiesObj As TradEPermit.UC.Party
        ' Holds the name of the element most recently visited at any depth, and the catch block
        ' reports it as the failing field. Every loop assigns it before converting that element's
        ' text, so a format error names the element whose text failed. If the exception comes from
        ' Save or the audit write, it names the last element in the input instead.
        Dim strName As String
        ' Everything from the first read of the input to the audit write is inside this one Try.
        ' An exception from parsing, from Save or from Write_Audit_Trail is therefore caught below
        ' and reported through vstrErrorMessage, not passed to the caller.
        Try

            ' If xmlBase2 holds several CertificateOfOrigin elements, they are all merged into the
            ' same object. itemIndex and docIndex are not reset between them, so the caps apply to
            ' the combined total.
            For Each FirstLevelNode As Xml.XmlNode In xmlBase2
                ' The child list is taken before the name test. For a text node it is simply
                ' empty, and only the CertificateOfOrigin case walks it.
                Dim SecondLevelNodeList As Xml.XmlNodeList = FirstLevelNode.ChildNodes
                If FirstLevelNode.Name.Length > 0 Then
                    strName = FirstLevelNode.Name
                    ' When whitespace is preserved, the indentation between elements appears as
                    ' "#text" nodes; these are skipped here and at each level below. Loops that
                    ' leave out this check act only on named cases, so a text node falls through
                    ' their Select Case unused.
                    If Not strName = "#text" Then

                        Select Case strName
                            Case "CertificateOfOrigin"
                                ' Each child of CertificateOfOrigin chooses a section by its name:
                                ' Header, Certificate, Transport, Party,
                                ' SupportingDocumentReference, Item or Summary. Other names are
                                ' read past. Sections may come in any order, because every section
                                ' that touches rowIndex leaves it at 0 when it ends, so the next
                                ' section starts its index-addressed list at 0.
                                For Each SecondLevelNode As Xml.XmlNode In SecondLevelNodeList
                                    Dim ThirdLevelNodeList As Xml.XmlNodeList = SecondLevelNode.ChildNodes
                                    strName = SecondLevelNode.Name
                                    If Not strName = "#text" Then
                                        ' A section name may appear more than once. A repeated
                                        ' Header, Certificate or Summary writes into the same
                                        ' single object again, so later values replace earlier
                                        ' ones. Each repeated Item, Party child or
                                        ' SupportingDocumentReference adds a new entry instead.
                                        Select Case strName
                                            Case "Header"
                                                For Each ThirdLevelNode As Xml.XmlNode In ThirdLevelNodeList
                                                    Dim FourthLevelNodeList As Xml.XmlNodeList = ThirdLevelNode.ChildNodes
                                                    strName = ThirdLevelNode.Name
                                                    ' This runs once per Header child, so DeclarantID is
                                                    ' filled from strRecipientID before any
                                                    ' IssuingAuthorityID is examined. It is set again
                                                    ' after parsing.
                                                    objCertificateOfOrigin.Header.DeclarantID = strRecipientID

                                                    If Not strName = "#text" Then

                                                        Select Case strName
                                                            Case "MessageReference"
                                                                ' InnerText joins the text of all descendants, and
                                                                ' Trim removes only leading and trailing white
                                                                ' space. An indented value with a line break and
                                                                ' spaces before REF1 is therefore stored as REF1. A
                                                                ' second MessageReference overwrites the first, as
                                                                ' happens with every field here that is set by a
                                                                ' plain assignment.
                                                                objCertificateOfOrigin.Header.MessageReference = ThirdLevelNode.InnerText.Trim
                                                            Case "UniqueReferenceNumber"
                                                                ' UniqueReferenceNumber is only a container. Its ID,
                                                                ' Date and SequenceNumeric children are read, and
                                                                ' any other child is passed over.
                                                                For Each FifthLevelNode As Xml.XmlNode In FourthLevelNodeList
                                                                    strName = FifthLevelNode.Name
                                                                    If Not strName = "#text" Then

                                                                        Select Case strName
                                                                            Case "ID"
                                                                                objCertificateOfOrigin.Header.UCRID = FifthLevelNode.InnerText.Trim

                                                                            ' The date is passed on as trimmed text. Unlike
                                                                            ' SubmissionDatetime, this method does not parse it,
                                                                            ' so its format is not checked at this point.
                                                                            Case "Date"
                                                                                objCertificateOfOrigin.Header.UCRDate = FifthLevelNode.InnerText.Trim

                                                                            Case "SequenceNumeric"
                                                                                ' SequenceNumeric is also passed on as text, not
                                                                                ' through Convert.ToInt32 as the numeric fields
                                                                                ' elsewhere in this method are, so a non-numeric
                                                                                ' value does not stop parsing here.
                                                                                objCertificateOfOrigin.Header.UCRSequence = FifthLevelNode.InnerText.Trim


                                                                        End Select
                                                                    End If
                                                                Next
                                                            Case "IssuingAuthorityID"
                                                                ' DeclarantID was set from strRecipientID just
                                                                ' above, on every Header child. So the issuing
                                                                ' authority from the input is kept only when
                                                                ' strRecipientID is Nothing or empty; Len treats
                                                                ' Nothing as 0.
                                                                If Len(objCertificateOfOrigin.Header.DeclarantID) <= 0 Then
                                                                    objCertificateOfOrigin.Header.IssuingAuthorityID = ThirdLevelNode.InnerText.Trim
                                                                End If

                                                            Case "CommonAccessReference"
                                                                objCertificateOfOrigin.TradeNetMessage.MessageType = ThirdLevelNode.InnerText.Trim
                                                                objCertificateOfOrigin.Header.MessageType = ThirdLevelNode.InnerText.Trim

                                                            Case "DeclarationType"
                                                                ' DeclarationType is stored as trimmed text. The
                                                                ' ApplicationType case tests its length, so an empty
                                                                ' DeclarationType element counts the same as none.
                                                                objCertificateOfOrigin.Header.DeclarationType = ThirdLevelNode.InnerText.Trim

                                                            Case "ApplicationType"
                                                                ' ApplicationType is kept only when no non-empty
                                                                ' DeclarationType has been read before it. The order
                                                                ' of these two elements in the header therefore
                                                                ' decides whether ApplicationType is stored.
                                                                If Len(objCertificateOfOrigin.Header.DeclarationType) <= 0 Then
                                                                    objCertificateOfOrigin.Header.ApplicationType = ThirdLevelNode.InnerText.Trim
                                                                End If

                                                            Case "DeclarationIndicator"
                                                                ' Convert.ToBoolean accepts only "True" or "False",
                                                                ' in any letter case and with surrounding white
                                                                ' space. Values such as "1", "0" or "Y" throw a
                                                                ' FormatException and abort the whole declaration
                                                                ' with this field named.
                                                                objCertificateOfOrigin.Header.DeclarationIndicator = Convert.ToBoolean(ThirdLevelNode.InnerText.Trim)
                                                            Case "PreviousPermitNumber"

                                                                ' Stored as given, with no check that it names an
                                                                ' existing permit.
                                                                objCertificateOfOrigin.Header.PreviousPermitNumber = ThirdLevelNode.InnerText.Trim
                                                            Case "CertificateAdditionalInformation"
                                                                For Each FifthLevelNode As Xml.XmlNode In FourthLevelNodeList
                                                                    strName = FifthLevelNode.Name
                                                                    Select Case strName
                                                                        Case "Line"
                                                                            ' Each Line becomes a remark numbered in document
                                                                            ' order, so three Line elements give SequenceNumber
                                                                            ' 1, 2 and 3. There is no cap on the number of
                                                                            ' remarks. Other child names, including whitespace
                                                                            ' text, are ignored.
                                                                            objCertificateOfOrigin.HeaderRemarks.Add(New TradEPermit.UC.HeaderRemarks)
                                                                            ' Count - 1 is the index of the remark just added,
                                                                            ' so the five assignments that follow all fill that
                                                                            ' new entry, however many remarks were already in
                                                                            ' the list.
                                                                            objCertificateOfOrigin.HeaderRemarks(objCertificateOfOrigin.HeaderRemarks.Count - 1).JobNumber = strJobNumber
                                                                            objCertificateOfOrigin.HeaderRemarks(objCertificateOfOrigin.HeaderRemarks.Count - 1).CRNumber = strCRNumber
                                                                            objCertificateOfOrigin.HeaderRemarks(objCertificateOfOrigin.HeaderRemarks.Count - 1).UserID = strUserID
                                                                            objCertificateOfOrigin.HeaderRemarks(objCertificateOfOrigin.HeaderRemarks.Count - 1).Remarks = FifthLevelNode.InnerText.Trim
                                                                            ' The number comes from remarksIndex, not from the
                                                                            ' list, so it counts remarks added by this function
                                                                            ' only. Two CertificateAdditionalInformation blocks
                                                                            ' of two Lines each give SequenceNumber 1, 2, 3 and
                                                                            ' 4.
                                                                            objCertificateOfOrigin.HeaderRemarks(objCertificateOfOrigin.HeaderRemarks.Count - 1).SequenceNumber = remarksIndex + 1
                                                                            remarksIndex = remarksIndex + 1
                                                                    End Select
                                                                Next
                                                            Case "SubmissionDatetime"
                                                                ' The text is read as fixed-position digits in the
                                                                ' form yyyyMMddHHmmss: characters 0-3 are the year,
                                                                ' 4-5 the month, 6-7 the day, 8-9 the hour, 10-11
                                                                ' the minute and 12-13 the second. Anything after
                                                                ' the 14th character is ignored. Text shorter than
                                                                ' 14 characters throws, and separators such as "-"
                                                                ' or ":" shift the positions and yield wrong or
                                                                ' invalid parts. An impossible value such as month
                                                                ' 13 also throws. Any of these aborts the
                                                                ' declaration with this field named. The result is
                                                                ' tagged as local time without conversion.
                                                                objCertificateOfOrigin.Header.SubmissionDatetime = New Date(Convert.ToInt32(ThirdLevelNode.InnerText.Trim.Substring(0, 4)), _
                                                                                                                                 Convert.ToInt32(ThirdLevelNode.InnerText.Trim.Substring(4, 2)), _
                                                                                                                                 Convert.ToInt32(ThirdLevelNode.InnerText.Trim.Substring(6, 2)), _
                                                                                                                                 Convert.ToInt32(ThirdLevelNode.InnerText.Trim.Substring(8, 2)), _
                                                                                                                                 Convert.ToInt32(ThirdLevelNode.InnerText.Trim.Substring(10, 2)), _
                                                                                                                                 Convert.ToInt32(ThirdLevelNode.InnerText.Trim.Substring(12, 2)), _
                                                                                                                                 DateTimeKind.Local)
                                                        End Select
                                                    End If

                                                Next

                                                ' Header rows do not use these counters. Resetting
                                                ' them here makes the Certificate section start
                                                ' CertificateDetails at index 0.
                                                rowIndex = 0
                                                descriptionIndex = 0

                                            Case "Certificate"
                                                ' additionalCount and transportCount are declared
                                                ' with an initial value inside this Case, so each
                                                ' Certificate element starts them at 0. A second
                                                ' Certificate section gets its own five ADD and five
                                                ' TRA entries, numbered again from 1.
                                                Dim additionalCount As Integer = 0
                                                Dim transportCount As Integer = 0

                                                For Each ThirdLevelNode As Xml.XmlNode In ThirdLevelNodeList
                                                    Dim FourthLevelNodeList As Xml.XmlNodeList = ThirdLevelNode.ChildNodes
                                                    strName = ThirdLevelNode.Name
                                                    If Not strName = "#text" Then
                                                        Select Case strName

                                                            Case "ApplicationProductType"
                                                                objCertificateOfOrigin.Certificate.ApplicationProductType = ThirdLevelNode.InnerText.Trim
                                                                ' JobNumber, CRNumber and UserID on Certificate are
                                                                ' set only when ApplicationProductType is present.
                                                                ' Without that element, the certificate keeps its
                                                                ' default key values.
                                                                objCertificateOfOrigin.Certificate.JobNumber = strJobNumber
                                                                objCertificateOfOrigin.Certificate.CRNumber = strCRNumber
                                                                objCertificateOfOrigin.Certificate.UserID = strUserID

                                                            Case "EntryYear"
                                                                ' Must be a whole number within Int32 range; an
                                                                ' empty element or text with a decimal point throws.
                                                                objCertificateOfOrigin.Certificate.EntryYear = Convert.ToInt32(ThirdLevelNode.InnerText.Trim)

                                                            ' Stored as trimmed text, including an empty string
                                                            ' when the element is present but blank.
                                                            Case "GSPDonorCountry"
                                                                objCertificateOfOrigin.Certificate.GSPDonorCountry = ThirdLevelNode.InnerText.Trim

                                                            Case "CertificateDetail"
                                                                ' Only the first two CertificateDetail elements are
                                                                ' stored; further ones are read past without effect.
                                                                ' rowIndex doubles as the list index. It matches the
                                                                ' new row only because CertificateDetails starts
                                                                ' empty and rowIndex is 0 when the Certificate
                                                                ' section begins.
                                                                If rowIndex < 2 Then
                                                                    ' The detail is added before its fields are set so
                                                                    ' that CertificateDetails(rowIndex) names it. For
                                                                    ' the first detail rowIndex is 0 and Count becomes
                                                                    ' 1; for the second, rowIndex is 1 and Count becomes
                                                                    ' 2.
                                                                    objCertificateOfOrigin.Certificate.CertificateDetails.Add(New TradEPermit.UC.CertificateDetails)
                                                                    objCertificateOfOrigin.Certificate.CertificateDetails(rowIndex).JobNumber = strJobNumber
                                                                    objCertificateOfOrigin.Certificate.CertificateDetails(rowIndex).CRNumber = strCRNumber
                                                                    objCertificateOfOrigin.Certificate.CertificateDetails(rowIndex).UserID = strUserID
                                                                    ' Only SequenceNumeric, CertificateType and
                                                                    ' CopiesNumeric are read from a detail; its other
                                                                    ' children are ignored.
                                                                    For Each FourthLevelNode As Xml.XmlNode In FourthLevelNodeList
                                                                        strName = FourthLevelNode.Name
                                                                        If Not strName = "#text" Then

                                                                            Select Case strName
                                                                                Case "SequenceNumeric"
                                                                                    ' SequenceNumber is taken from the input as given.
                                                                                    ' When the element is missing, it keeps its default
                                                                                    ' rather than the row position.
                                                                                    objCertificateOfOrigin.Certificate.CertificateDetails(rowIndex).SequenceNumber = Convert.ToInt32(FourthLevelNode.InnerText.Trim)
                                                                                Case "CertificateType"
                                                                                    objCertificateOfOrigin.Certificate.CertificateDetails(rowIndex).CertificateType = FourthLevelNode.InnerText.Trim
                                                                                Case "CopiesNumeric"
                                                                                    ' CopiesNumeric must be whole-number text. An empty
                                                                                    ' element throws, and the error message then names
                                                                                    ' CopiesNumeric as the field.
                                                                                    objCertificateOfOrigin.Certificate.CertificateDetails(rowIndex).CopiesNumeric = Convert.ToInt32(FourthLevelNode.InnerText.Trim)

                                                                            End Select
                                                                        End If
                                                                    Next

                                                                    ' rowIndex advances only inside the If, so a third
                                                                    ' or later CertificateDetail changes neither the
                                                                    ' list nor the counter.
                                                                    rowIndex = rowIndex + 1
                                                                End If
                                                            Case "PreferenceContentPercent"
                                                                ' Parsed as a whole number, so a fractional
                                                                ' percentage such as "12.5" throws a
                                                                ' FormatException.
                                                                objCertificateOfOrigin.Certificate.PreferenceContentPercent = Convert.ToInt32(ThirdLevelNode.InnerText.Trim)
                                                            Case "CurrencyCode"
                                                                ' Stored as trimmed text. No currency list is
                                                                ' checked here.
                                                                objCertificateOfOrigin.Certificate.CurrencyCode = ThirdLevelNode.InnerText.Trim
                                                            Case "AdditionalCertificateDetails"
                                                                ' AdditionalCertificateDetails and TransportDetails
                                                                ' share CertificateDetailsOthers but keep separate
                                                                ' caps of five and separate numbering. They are told
                                                                ' apart by DetailsType "ADD" or "TRA". Two
                                                                ' additional entries and one transport entry give
                                                                ' ADD 1, ADD 2 and TRA 1, in the order they appear.
                                                                ' Count - 1 is used here because the list holds both
                                                                ' kinds.
                                                                If additionalCount < 5 Then
                                                                    objCertificateOfOrigin.Certificate.CertificateDetailsOthers.Add(New TradEPermit.UC.CertificateDetailsOthers)
                                                                    objCertificateOfOrigin.Certificate.CertificateDetailsOthers(objCertificateOfOrigin.Certificate.CertificateDetailsOthers.Count - 1).JobNumber = strJobNumber
                                                                    objCertificateOfOrigin.Certificate.CertificateDetailsOthers(objCertificateOfOrigin.Certificate.CertificateDetailsOthers.Count - 1).CRNumber = strCRNumber
                                                                    objCertificateOfOrigin.Certificate.CertificateDetailsOthers(objCertificateOfOrigin.Certificate.CertificateDetailsOthers.Count - 1).UserID = strUserID
                                                                    ' SequenceNumber comes from additionalCount + 1, not
                                                                    ' from the list position. After TRA 1, the next
                                                                    ' additional entry is still ADD 1, though it sits at
                                                                    ' list index 1.
                                                                    objCertificateOfOrigin.Certificate.CertificateDetailsOthers(objCertificateOfOrigin.Certificate.CertificateDetailsOthers.Count - 1).SequenceNumber = additionalCount + 1
                                                                    ' DetailsItem takes the element's whole trimmed
                                                                    ' text; this kind of entry has no child fields.
                                                                    objCertificateOfOrigin.Certificate.CertificateDetailsOthers(objCertificateOfOrigin.Certificate.CertificateDetailsOthers.Count - 1).DetailsItem = ThirdLevelNode.InnerText.Trim
                                                                    objCertificateOfOrigin.Certificate.CertificateDetailsOthers(objCertificateOfOrigin.Certificate.CertificateDetailsOthers.Count - 1).DetailsType = "ADD"

                                                                    ' The counter moves only when an entry is stored, so
                                                                    ' a sixth AdditionalCertificateDetails leaves both
                                                                    ' the list and the count unchanged.
                                                                    additionalCount = additionalCount + 1
                                                                End If


                                                            Case "TransportDetails"
                                                                ' TransportDetails goes through the same steps as
                                                                ' AdditionalCertificateDetails, with its own counter
                                                                ' and DetailsType TRA. A sixth TransportDetails is
                                                                ' dropped, while additional entries can still be
                                                                ' stored up to their own cap.
                                                                If transportCount < 5 Then
                                                                    objCertificateOfOrigin.Certificate.CertificateDetailsOthers.Add(New TradEPermit.UC.CertificateDetailsOthers)
                                                                    objCertificateOfOrigin.Certificate.CertificateDetailsOthers(objCertificateOfOrigin.Certificate.CertificateDetailsOthers.Count - 1).JobNumber = strJobNumber
                                                                    objCertificateOfOrigin.Certificate.CertificateDetailsOthers(objCertificateOfOrigin.Certificate.CertificateDetailsOthers.Count - 1).CRNumber = strCRNumber
                                                                    objCertificateOfOrigin.Certificate.CertificateDetailsOthers(objCertificateOfOrigin.Certificate.CertificateDetailsOthers.Count - 1).UserID = strUserID
                                                                    objCertificateOfOrigin.Certificate.CertificateDetailsOthers(objCertificateOfOrigin.Certificate.CertificateDetailsOthers.Count - 1).SequenceNumber = transportCount + 1
                                                                    objCertificateOfOrigin.Certificate.CertificateDetailsOthers(objCertificateOfOrigin.Certificate.CertificateDetailsOthers.Count - 1).DetailsItem = ThirdLevelNode.InnerText.Trim
                                                                    objCertificateOfOrigin.Certificate.CertificateDetailsOthers(objCertificateOfOrigin.Certificate.CertificateDetailsOthers.Count - 1).DetailsType = "TRA"

                                                                    transportCount = transportCount + 1
                                                                End If
                                                        End Select
                                                    End If

                                                Next

                                                ' Clears the counters so the Transport section
                                                ' writes Transports starting at index 0.
                                                rowIndex = 0
                                                descriptionIndex = 0
                                                marksIndex = 0
                                            Case "Transport"
                                                For Each ThirdLevelNode As Xml.XmlNode In ThirdLevelNodeList
                                                    Dim FourthLevelNodeList As Xml.XmlNodeList = ThirdLevelNode.ChildNodes
                                                    ' Only OutwardTransport children create a transport
                                                    ' row; any other child of Transport is ignored.
                                                    If ThirdLevelNode.Name = "OutwardTransport" Then
                                                        ' Transports(rowIndex) names the new row because the
                                                        ' list starts empty and rowIndex is 0 when this
                                                        ' section starts. Two OutwardTransport elements give
                                                        ' rows 0 and 1, with SequenceNumber 1 and 2.
                                                        objCertificateOfOrigin.Transports.Add(New TradEPermit.UC.Transport)
                                                        objCertificateOfOrigin.Transports(rowIndex).JobNumber = strJobNumber
                                                        objCertificateOfOrigin.Transports(rowIndex).CRNumber = strCRNumber
                                                        objCertificateOfOrigin.Transports(rowIndex).UserID = strUserID
                                                        ' Direction is fixed to OU for every row made here,
                                                        ' since only OutwardTransport children are taken.
                                                        objCertificateOfOrigin.Transports(rowIndex).Direction = "OU"
                                                        objCertificateOfOrigin.Transports(rowIndex).SequenceNumber = rowIndex + 1

                                                        For Each FourthLevelNode As Xml.XmlNode In FourthLevelNodeList
                                                            Dim FifthLevelNodeList As Xml.XmlNodeList = FourthLevelNode.ChildNodes
                                                            strName = FourthLevelNode.Name
                                                            If Not strName = "#text" Then
                                                                Select Case strName
                                                                    ' TransportMeans holds TransportMode and
                                                                    ' MAWBOUCROBLNumber. The mode details one level
                                                                    ' further down go to the same transport row.
                                                                    Case "TransportMeans"
                                                                        For Each FifthLevelNode As Xml.XmlNode In FifthLevelNodeList
                                                                            Dim SixthLevelNodeList As Xml.XmlNodeList = FifthLevelNode.ChildNodes
                                                                            strName = FifthLevelNode.Name
                                                                            Select Case strName
                                                                                Case "TransportMode"
                                                                                    For Each SixthLevelNode As Xml.XmlNode In SixthLevelNodeList
                                                                                        Dim SeventhLevelNodeList As Xml.XmlNodeList = SixthLevelNode.ChildNodes
                                                                                        strName = SixthLevelNode.Name
                                                                                        If Not strName = "#text" Then
                                                                                            Select Case strName
                                                                                                Case "ModeCode"
                                                                                                    ' ModeCode fills TransportModeCode as trimmed text.
                                                                                                    objCertificateOfOrigin.Transports(rowIndex).TransportModeCode = SixthLevelNode.InnerText.Trim
                                                                                                Case "ConveyanceReferenceNumber"
                                                                                                    ' ConveyanceReferenceNumber fills TransportID, and
                                                                                                    ' TransportIdentifier just below fills VesselName.
                                                                                                    ' The element and property names do not line up, so
                                                                                                    ' follow this mapping when tracing a field.
                                                                                                    objCertificateOfOrigin.Transports(rowIndex).TransportID = SixthLevelNode.InnerText.Trim
                                                                                                Case "TransportIdentifier"
                                                                                                    objCertificateOfOrigin.Transports(rowIndex).VesselName = SixthLevelNode.InnerText.Trim
                                                                                            End Select

                                                                                        End If
                                                                                    Next
                                                                                Case "MAWBOUCROBLNumber"
                                                                                    ' MAWBOUCROBLNumber is a child of TransportMeans
                                                                                    ' itself, beside TransportMode, not inside it.
                                                                                    objCertificateOfOrigin.Transports(rowIndex).MAWBOUCROBLNumber = FifthLevelNode.InnerText.Trim
                                                                            End Select
                                                                        Next
                                                                    Case "DepartureDate"
                                                                        ' Only the first eight characters are used, read as
                                                                        ' yyyyMMdd. A trailing time part is ignored, and
                                                                        ' shorter text throws. The result is midnight with
                                                                        ' an unspecified DateTimeKind.
                                                                        objCertificateOfOrigin.Transports(rowIndex).DepartureDate = New Date(Convert.ToInt32(FourthLevelNode.InnerText.Trim.Substring(0, 4)), _
                                                                                                                                       Convert.ToInt32(FourthLevelNode.InnerText.Trim.Substring(4, 2)), _
                                                                                                                                       Convert.ToInt32(FourthLevelNode.InnerText.Trim.Substring(6, 2)))
                                                                    Case "DischargePort"
                                                                        ' DischargePort and FinalDestinationCountry are
                                                                        ' direct children of OutwardTransport and are stored
                                                                        ' as trimmed text.
                                                                        objCertificateOfOrigin.Transports(rowIndex).DischargePort = FourthLevelNode.InnerText.Trim

                                                                    Case "FinalDestinationCountry"
                                                                        objCertificateOfOrigin.Transports(rowIndex).FinalDestinationCountry = FourthLevelNode.InnerText.Trim
                                                                End Select
                                                            End If
                                                        Next

                                                        ' The row counter advances after each
                                                        ' OutwardTransport, even one with no recognised
                                                        ' children. Such a row still carries its keys, OU
                                                        ' and its sequence number.
                                                        rowIndex = rowIndex + 1
                                                    End If
                                                Next
                                                ' Cleared so that an Item, Certificate or later
                                                ' Transport section that follows starts its index at
                                                ' 0.
                                                rowIndex = 0

                                            Case "Party"
                                                For Each ThirdLevelNode As Xml.XmlNode In ThirdLevelNodeList
                                                    Dim FourthLevelNodeList As Xml.XmlNodeList = ThirdLevelNode.ChildNodes
                                                    strName = ThirdLevelNode.Name
                                                    If Not strName = "#text" Then
                                                        ' Each recognised child adds one Party with a
                                                        ' two-letter Type: DeclarantParty gives DT,
                                                        ' DeclaringAgentParty AE, FreightForwarderParty FW,
                                                        ' OutwardCarrierAgentParty CA, ExporterParty EX,
                                                        ' ConsigneeParty CN and ManufacturerParty MF. A
                                                        ' repeated party element adds another Party with the
                                                        ' same key text.
                                                        Select Case strName

                                                            Case "DeclarantParty"
                                                                ' Each party object is keyed with the job number, CR
                                                                ' number and user ID joined to its two-letter type
                                                                ' code. For example, job "J1", CR "C2" and user "U3"
                                                                ' give "J1C2U3DT" for the declarant. A fresh object
                                                                ' is created for each party element.
                                                                partiesObj = New TradEPermit.UC.Party(strJobNumber & strCRNumber & strUserID & "DT")
                                                                ' The job number, CR number and user ID are also set
                                                                ' on their own properties, besides being joined into
                                                                ' the key passed to the constructor.
                                                                partiesObj.JobNumber = strJobNumber
                                                                partiesObj.CRNumber = strCRNumber
                                                                partiesObj.UserID = strUserID
                                                                partiesObj.Type = "DT"
                                                                For Each FourthLevelNode As Xml.XmlNode In FourthLevelNodeList
                                                                    Dim FifthLevelNodeList As Xml.XmlNodeList = FourthLevelNode.ChildNodes
                                                                    strName = FourthLevelNode.Name
                                                                    If Not strName = "#text" Then
                                                                        Select Case strName
                                                                            ' The declarant is read from PersonInformation and
                                                                            ' Telephone only. It has no PartyIdentification or
                                                                            ' PartyName branch, so its identity goes to ICNumber
                                                                            ' and Name1 rather than PartyCRNumber and
                                                                            ' PartyName1.
                                                                            Case "PersonInformation"
                                                                                For Each FifthLevelNode As Xml.XmlNode In FifthLevelNodeList
                                                                                    Dim SixthLevelNodeList As Xml.XmlNodeList = FifthLevelNode.ChildNodes
                                                                                    strName = FifthLevelNode.Name
                                                                                    If Not strName = "#text" Then
                                                                                        Select Case strName
                                                                                            Case "CodeValue"
                                                                                                ' CodeValue fills ICNumber, and a later CodeValue
                                                                                                ' overwrites it. Name, by contrast, keeps the first
                                                                                                ' non-empty value.
                                                                                                partiesObj.ICNumber = FifthLevelNode.InnerText.Trim

                                                                                            Case "Name"
                                                                                                ' The first non-empty Name is kept; later Name
                                                                                                ' elements and blank ones are ignored.
                                                                                                If Len(partiesObj.Name1) <= 0 Then
                                                                                                    If Len(FifthLevelNode.InnerText.Trim) > 0 Then
                                                                                                        partiesObj.Name1 = FifthLevelNode.InnerText.Trim
                                                                                                    End If
                                                                                                End If

                                                                                        End Select

                                                                                    End If
                                                                                Next

                                                                            Case "Telephone"
                                                                                ' Telephone is a direct child of DeclarantParty, not
                                                                                ' of PersonInformation, and is stored as trimmed
                                                                                ' text.
                                                                                partiesObj.TelephoneNumber = FourthLevelNode.InnerText.Trim

                                                                        End Select
                                                                    End If
                                                                Next
                                                                ' The declarant is added only after all its children
                                                                ' are read, so it enters the list filled. It is
                                                                ' added even when no field was found.
                                                                objCertificateOfOrigin.Parties.Add(partiesObj)
                                                            Case "DeclaringAgentParty"
                                                                ' Same key scheme with suffix AE: job "J1", CR "C2"
                                                                ' and user "U3" give "J1C2U3AE".
                                                                partiesObj = New TradEPermit.UC.Party(strJobNumber & strCRNumber & strUserID & "AE")
                                                                partiesObj.JobNumber = strJobNumber
                                                                partiesObj.CRNumber = strCRNumber
                                                                partiesObj.UserID = strUserID
                                                                partiesObj.Type = "AE"
                                                                For Each FourthLevelNode As Xml.XmlNode In FourthLevelNodeList
                                                                    Dim FifthLevelNodeList As Xml.XmlNodeList = FourthLevelNode.ChildNodes
                                                                    strName = FourthLevelNode.Name
                                                                    If Not strName = "#text" Then
                                                                        Select Case strName
                                                                            ' For the declaring agent, PartyIdentification and
                                                                            ' PartyName are direct children of the party
                                                                            ' element. The exporter and manufacturer nest them
                                                                            ' one level deeper, under PartyDetail.
                                                                            Case "PartyIdentification"
                                                                                For Each FifthLevelNode As Xml.XmlNode In FifthLevelNodeList
                                                                                    Dim SixthLevelNodeList As Xml.XmlNodeList = FifthLevelNode.ChildNodes
                                                                                    strName = FifthLevelNode.Name
                                                                                    If Not strName = "#text" Then
                                                                                        Select Case strName
                                                                                            Case "ID"
                                                                                                ' The ID goes to PartyCRNumber. When there are
                                                                                                ' several ID children, the last one stays.
                                                                                                partiesObj.PartyCRNumber = FifthLevelNode.InnerText.Trim

                                                                                        End Select
                                                                                    End If
                                                                                Next
                                                                            Case "PartyName"
                                                                                For Each FifthLevelNode As Xml.XmlNode In FifthLevelNodeList
                                                                                    Dim SixthLevelNodeList As Xml.XmlNodeList = FifthLevelNode.ChildNodes
                                                                                    strName = FifthLevelNode.Name
                                                                                    If Not strName = "#text" Then
                                                                                        Select Case strName
                                                                                            Case "Name"
                                                                                                ' A Name that is blank after trimming still sets
                                                                                                ' PartyName1 to an empty string. The slot therefore
                                                                                                ' stays open, and the next Name fills PartyName1
                                                                                                ' rather than PartyName2.
                                                                                                If Len(partiesObj.PartyName1) <= 0 Then
                                                                                                    ' The first Name is cut to 50 characters, so a
                                                                                                    ' 60-character name keeps characters 1-50 and drops
                                                                                                    ' the rest.
                                                                                                    If Len(FifthLevelNode.InnerText.Trim) > 50 Then
                                                                                                        partiesObj.PartyName1 = Mid(FifthLevelNode.InnerText.Trim, 1, 50)
                                                                                                    Else
                                                                                                        partiesObj.PartyName1 = FifthLevelNode.InnerText.Trim
                                                                                                    End If
                                                                                                ElseIf Len(partiesObj.PartyName2) <= 0 Then
                                                                                                    If Len(FifthLevelNode.InnerText.Trim) > 50 Then
                                                                                                        partiesObj.PartyName2 = Mid(FifthLevelNode.InnerText.Trim, 51, 50)
                                                                                                    Else
                                                                                                        ' A second Name of 50 characters or fewer becomes
                                                                                                        ' PartyName2 as given. Once both slots hold text,
                                                                                                        ' any further Name is ignored.
                                                                                                        partiesObj.PartyName2 = FifthLevelNode.InnerText.Trim
                                                                                                    End If
                                                                                                End If
                                                                                        End Select
                                                                                    End If
                                                                                Next
                                                                        End Select
                                                                    End If
                                                                Next
                                                                ' The party is added even when none of its child
                                                                ' elements were present, carrying only its keys and
                                                                ' type.
                                                                objCertificateOfOrigin.Parties.Add(partiesObj)
                                                            Case "FreightForwarderParty"
                                                                ' The freight forwarder reads the same
                                                                ' PartyIdentification and PartyName layout as the
                                                                ' declaring agent, keyed and typed FW.
                                                                partiesObj = New TradEPermit.UC.Party(strJobNumber & strCRNumber & strUserID & "FW")
                                                                partiesObj.JobNumber = strJobNumber
                                                                partiesObj.CRNumber = strCRNumber
                                                                partiesObj.UserID = strUserID
                                                                partiesObj.Type = "FW"
                                                                For Each FourthLevelNode As Xml.XmlNode In FourthLevelNodeList
                                                                    Dim FifthLevelNodeList As Xml.XmlNodeList = FourthLevelNode.ChildNodes
                                                                    strName = FourthLevelNode.Name
                                                                    If Not strName = "#text" Then
                                                                        Select Case strName
                                                                            Case "PartyIdentification"
                                                                                For Each FifthLevelNode As Xml.XmlNode In FifthLevelNodeList
                                                                                    Dim SixthLevelNodeList As Xml.XmlNodeList = FifthLevelNode.ChildNodes
                                                                                    strName = FifthLevelNode.Name
                                                                                    If Not strName = "#text" Then
                                                                                        Select Case strName
                                                                                            Case "ID"
                                                                                                ' A later ID overwrites an earlier one, as for the
                                                                                                ' declaring agent.
                                                                                                partiesObj.PartyCRNumber = FifthLevelNode.InnerText.Trim
                                                                                        End Select
                                                                                    End If
                                                                                Next
                                                                            Case "PartyName"
                                                                                For Each FifthLevelNode As Xml.XmlNode In FifthLevelNodeList
                                                                                    Dim SixthLevelNodeList As Xml.XmlNodeList = FifthLevelNode.ChildNodes
                                                                                    strName = FifthLevelNode.Name
                                                                                    If Not strName = "#text" Then
                                                                                        Select Case strName
                                                                                            Case "Name"
                                                                                                If Len(partiesObj.PartyName1) <= 0 Then
                                                                                                    ' Same 50-character cut as for the declaring agent.
                                                                                                    If Len(FifthLevelNode.InnerText.Trim) > 50 Then
                                                                                                        partiesObj.PartyName1 = Mid(FifthLevelNode.InnerText.Trim, 1, 50)
                                                                                                    Else
                                                                                                        partiesObj.PartyName1 = FifthLevelNode.InnerText.Trim
                                                                                                    End If
                                                                                                ElseIf Len(partiesObj.PartyName2) <= 0 Then
                                                                                                    If Len(FifthLevelNode.InnerText.Trim) > 50 Then
                                                                                                        partiesObj.PartyName2 = Mid(FifthLevelNode.InnerText.Trim, 51, 50)
                                                                                                    Else
                                                                                                        partiesObj.PartyName2 = FifthLevelNode.InnerText.Trim
                                                                                                    End If
                                                                                                End If
                                                                                        End Select
                                                                                    End If
                                                                                Next
                                                                        End Select
                                                                    End If
                                                                Next
                                                                objCertificateOfOrigin.Parties.Add(partiesObj)
                                                            Case "OutwardCarrierAgentParty"
                                                                ' The outward carrier agent follows the same layout
                                                                ' and name rules, keyed and typed CA.
                                                                partiesObj = New TradEPermit.UC.Party(strJobNumber & strCRNumber & strUserID & "CA")
                                                                partiesObj.JobNumber = strJobNumber
                                                                partiesObj.CRNumber = strCRNumber
                                                                partiesObj.UserID = strUserID
                                                                partiesObj.Type = "CA"
                                                                For Each FourthLevelNode As Xml.XmlNode In FourthLevelNodeList
                                                                    Dim FifthLevelNodeList As Xml.XmlNodeList = FourthLevelNode.ChildNodes
                                                                    strName = FourthLevelNode.Name
                                                                    If Not strName = "#text" Then
                                                                        Select Case strName
                                                                            Case "PartyIdentification"
                                                                                For Each FifthLevelNode As Xml.XmlNode In FifthLevelNodeList
                                                                                    Dim SixthLevelNodeList As Xml.XmlNodeList = FifthLevelNode.ChildNodes
                                                                                    strName = FifthLevelNode.Name
                                                                                    ' Only children named ID are read; text nodes and
                                                                                    ' any other names fail the Equals test.
                                                                                    If strName.Equals("ID") Then
                                                                                        ' As for the other parties, a later ID overwrites an
                                                                                        ' earlier one.
                                                                                        partiesObj.PartyCRNumber = FifthLevelNode.InnerText.Trim
                                                                                    End If
                                                                                Next
                                                                            Case "PartyName"
                                                                                For Each FifthLevelNode As Xml.XmlNode In FifthLevelNodeList
                                                                                    Dim SixthLevelNodeList As Xml.XmlNodeList = FifthLevelNode.ChildNodes
                                                                                    strName = FifthLevelNode.Name
                                                                                    If Not strName = "#text" Then
                                                                                        Select Case strName
                                                                                            Case "Name"

                                                                                                If Len(partiesObj.PartyName1) <= 0 Then
                                                                                                    ' Same 50-character cut as for the declaring agent.
                                                                                                    If Len(FifthLevelNode.InnerText.Trim) > 50 Then
                                                                                                        partiesObj.PartyName1 = Mid(FifthLevelNode.InnerText.Trim, 1, 50)
                                                                                                    Else
                                                                                                        partiesObj.PartyName1 = FifthLevelNode.InnerText.Trim
                                                                                                    End If
                                                                                                ElseIf Len(partiesObj.PartyName2) <= 0 Then
                                                                                                    If Len(FifthLevelNode.InnerText.Trim) > 50 Then
                                                                                                        partiesObj.PartyName2 = Mid(FifthLevelNode.InnerText.Trim, 51, 50)
                                                                                                    Else
                                                                                                        partiesObj.PartyName2 = FifthLevelNode.InnerText.Trim
                                                                                                    End If
                                                                                                End If
                                                                                        End Select
                                                                                    End If
                                                                                Next
                                                                        End Select
                                                                    End If
                                                                Next
                                                                objCertificateOfOrigin.Parties.Add(partiesObj)

                                                            Case "ExporterParty"
                                                                ' The exporter, keyed and typed EX, nests its
                                                                ' identification and name under PartyDetail, while
                                                                ' its AddressLine sits directly under the party
                                                                ' element.
                                                                partiesObj = New TradEPermit.UC.Party(strJobNumber & strCRNumber & strUserID & "EX")
                                                                partiesObj.JobNumber = strJobNumber
                                                                partiesObj.CRNumber = strCRNumber
                                                                partiesObj.UserID = strUserID
                                                                partiesObj.Type = "EX"
                                                                For Each FourthLevelNode As Xml.XmlNode In FourthLevelNodeList
                                                                    Dim FifthLevelNodeList As Xml.XmlNodeList = FourthLevelNode.ChildNodes
                                                                    strName = FourthLevelNode.Name
                                                                    If Not strName = "#text" Then

                                                                        Select Case strName
                                                                            Case "PartyDetail"
                                                                                For Each FifthLevelNode As Xml.XmlNode In FifthLevelNodeList
                                                                                    Dim SixthLevelNodeList As Xml.XmlNodeList = FifthLevelNode.ChildNodes
                                                                                    strName = FifthLevelNode.Name
                                                                                    If Not strName = "#text" Then
                                                                                        Select Case strName
                                                                                            Case "PartyIdentification"
                                                                                                For Each SixthLevelNode As Xml.XmlNode In SixthLevelNodeList
                                                                                                    strName = SixthLevelNode.Name
                                                                                                    If Not strName = "#text" Then
                                                                                                        Select Case strName
                                                                                                            Case "ID"
                                                                                                                ' The ID under PartyDetail/PartyIdentification fills
                                                                                                                ' PartyCRNumber; the last ID wins.
                                                                                                                partiesObj.PartyCRNumber = SixthLevelNode.InnerText.Trim

                                                                                                        End Select
                                                                                                    End If
                                                                                                Next
                                                                                            Case "PartyName"
                                                                                                For Each SixthLevelNode As Xml.XmlNode In SixthLevelNodeList
                                                                                                    strName = SixthLevelNode.Name
                                                                                                    If Not strName = "#text" Then
                                                                                                        Select Case strName
                                                                                                            Case "Name"
                                                                                                                ' Each Name child is one line of the name, read from
                                                                                                                ' its own text: the first fills PartyName1 (cut to 35
                                                                                                                ' characters), a second PartyName2 and a third
                                                                                                                ' PartyName3. A second or third Name longer than 35
                                                                                                                ' characters gives only its characters 36-70 or 71-105.
                                                                                                                If Len(partiesObj.PartyName1) <= 0 Then
                                                                                                                    ' A 40-character first Name keeps characters 1 to 35
                                                                                                                    ' in PartyName1 and loses the last five.
                                                                                                                    If Len(SixthLevelNode.InnerText.Trim) > 35 Then
                                                                                                                        partiesObj.PartyName1 = Mid(SixthLevelNode.InnerText.Trim, 1, 35)
                                                                                                                    Else
                                                                                                                        partiesObj.PartyName1 = SixthLevelNode.InnerText.Trim
                                                                                                                    End If
                                                                                                                ElseIf Len(partiesObj.PartyName2) <= 0 Then
                                                                                                                    If Len(SixthLevelNode.InnerText.Trim) > 70 Then
                                                                                                                        partiesObj.PartyName2 = Mid(SixthLevelNode.InnerText.Trim, 36, 35)
                                                                                                                    ElseIf Len(SixthLevelNode.InnerText.Trim) > 35 Then
                                                                                                                        partiesObj.PartyName2 = Mid(SixthLevelNode.InnerText.Trim, 36, 35)
                                                                                                                    Else
                                                                                                                        ' A second Name of up to 35 characters becomes
                                                                                                                        ' PartyName2 as given.
                                                                                                                        partiesObj.PartyName2 = SixthLevelNode.InnerText.Trim
                                                                                                                    End If
                                                                                                                ElseIf Len(partiesObj.PartyName3) <= 0 Then
                                                                                                                    If Len(SixthLevelNode.InnerText.Trim) > 70 Then
                                                                                                                        partiesObj.PartyName3 = Mid(SixthLevelNode.InnerText.Trim, 71, 35)
                                                                                                                    ElseIf Len(SixthLevelNode.InnerText.Trim) <= 35 Then
                                                                                                                        partiesObj.PartyName3 = SixthLevelNode.InnerText.Trim
                                                                                                                    End If
                                                                                                                End If
                                                                                                        End Select
                                                                                                    End If
                                                                                                Next
                                                                                        End Select
                                                                                    End If
                                                                                Next

                                                                            ' AddressLine is a direct child of ExporterParty, a
                                                                            ' sibling of PartyDetail, not nested inside it.
                                                                            Case "AddressLine"
                                                                                For Each FifthLevelNode As Xml.XmlNode In FifthLevelNodeList
                                                                                    strName = FifthLevelNode.Name
                                                                                    ' Only Line children count. City, postal or country
                                                                                    ' children of an exporter's AddressLine are not
                                                                                    ' read, unlike for the consignee and the
                                                                                    ' manufacturer.
                                                                                    If strName.Equals("Line") Then
                                                                                        ' Address lines fill PartyAddress1 to PartyAddress3
                                                                                        ' in order, and a fourth line is dropped. A blank
                                                                                        ' Line leaves its slot empty, so the next Line lands
                                                                                        ' in that same slot.
                                                                                        If Len(partiesObj.PartyAddress1) <= 0 Then
                                                                                            ' Lines "A", blank, "B" give PartyAddress1 "A" and
                                                                                            ' PartyAddress2 "B", leaving PartyAddress3 for a
                                                                                            ' fourth Line.
                                                                                            partiesObj.PartyAddress1 = FifthLevelNode.InnerText.Trim
                                                                                        ElseIf Len(partiesObj.PartyAddress2) <= 0 Then
                                                                                            partiesObj.PartyAddress2 = FifthLevelNode.InnerText.Trim
                                                                                        ElseIf Len(partiesObj.PartyAddress3) <= 0 Then
                                                                                            partiesObj.PartyAddress3 = FifthLevelNode.InnerText.Trim
                                                                                        End If
                                                                                    End If
                                                                                Next
                                                                        End Select
                                                                    End If
                                                                Next
                                                                objCertificateOfOrigin.Parties.Add(partiesObj)
                                                            Case "ConsigneeParty"
                                                                ' The consignee, keyed and typed CN, has no
                                                                ' PartyIdentification branch, so this method sets no
                                                                ' PartyCRNumber for it. Its PartyName and
                                                                ' AddressLine are direct children of the party
                                                                ' element.
                                                                partiesObj = New TradEPermit.UC.Party(strJobNumber & strCRNumber & strUserID & "CN")
                                                                partiesObj.JobNumber = strJobNumber
                                                                partiesObj.CRNumber = strCRNumber
                                                                partiesObj.UserID = strUserID
                                                                partiesObj.Type = "CN"
                                                                For Each FourthLevelNode As Xml.XmlNode In FourthLevelNodeList
                                                                    Dim FifthLevelNodeList As Xml.XmlNodeList = FourthLevelNode.ChildNodes
                                                                    strName = FourthLevelNode.Name
                                                                    If Not strName = "#text" Then
                                                                        Select Case strName
                                                                            Case "PartyName"
                                                                                For Each FifthLevelNode As Xml.XmlNode In FifthLevelNodeList
                                                                                    Dim SixthLevelNodeList As Xml.XmlNodeList = FifthLevelNode.ChildNodes
                                                                                    strName = FifthLevelNode.Name
                                                                                    If Not strName = "#text" Then
                                                                                        Select Case strName
                                                                                            Case "Name"

                                                                                                If Len(partiesObj.PartyName1) <= 0 Then
                                                                                                    ' Each Name is one line of the name, as for the
                                                                                                    ' exporter, but only two are kept. A 50-character
                                                                                                    ' name sent as Names of 35 and 15 characters fills
                                                                                                    ' PartyName1 with characters 1-35 and PartyName2
                                                                                                    ' with 36-50.
                                                                                                    If Len(FifthLevelNode.InnerText.Trim) > 35 Then
                                                                                                        partiesObj.PartyName1 = Mid(FifthLevelNode.InnerText.Trim, 1, 35)
                                                                                                    Else
                                                                                                        partiesObj.PartyName1 = FifthLevelNode.InnerText.Trim
                                                                                                    End If
                                                                                                ElseIf Len(partiesObj.PartyName2) <= 0 Then
                                                                                                    If Len(FifthLevelNode.InnerText.Trim) > 70 Then
                                                                                                        partiesObj.PartyName2 = Mid(FifthLevelNode.InnerText.Trim, 36, 35)
                                                                                                    ElseIf Len(FifthLevelNode.InnerText.Trim) > 35 Then
                                                                                                        partiesObj.PartyName2 = Mid(FifthLevelNode.InnerText.Trim, 36, 35)
                                                                                                    Else
                                                                                                        ' A second Name of 35 characters or fewer is stored
                                                                                                        ' whole. A third Name finds both slots filled and is
                                                                                                        ' ignored.
                                                                                                        partiesObj.PartyName2 = FifthLevelNode.InnerText.Trim
                                                                                                    End If
                                                                                                End If
                                                                                        End Select

                                                                                    End If
                                                                                Next
                                                                            Case "AddressLine"
                                                                                For Each FifthLevelNode As Xml.XmlNode In FifthLevelNodeList
                                                                                    strName = FifthLevelNode.Name
                                                                                    Select Case strName
                                                                                        Case "Line"
                                                                                            ' The consignee keeps only two address lines; a
                                                                                            ' third is dropped. Blank lines behave as for the
                                                                                            ' exporter.
                                                                                            If Len(partiesObj.PartyAddress1) <= 0 Then
                                                                                                partiesObj.PartyAddress1 = FifthLevelNode.InnerText.Trim
                                                                                            ElseIf Len(partiesObj.PartyAddress2) <= 0 Then
                                                                                                partiesObj.PartyAddress2 = FifthLevelNode.InnerText.Trim
                                                                                            End If
                                                                                        ' City, subdivision, postal zone and country are
                                                                                        ' read as children of AddressLine, not as direct
                                                                                        ' children of the party.
                                                                                        Case "CityName"
                                                                                            ' A repeated CityName, CountrySubentityCode,
                                                                                            ' CountrySubentity, PostalZone or CountryCode
                                                                                            ' overwrites the earlier one; each is kept once per
                                                                                            ' party.
                                                                                            partiesObj.CityName = FifthLevelNode.InnerText.Trim
                                                                                        Case "CountrySubentityCode"
                                                                                            partiesObj.CountrySubentityCode = FifthLevelNode.InnerText.Trim
                                                                                        Case "CountrySubentity"
                                                                                            partiesObj.CountrySubentity = FifthLevelNode.InnerText.Trim
                                                                                        Case "PostalZone"
                                                                                            partiesObj.PostalZone = FifthLevelNode.InnerText.Trim
                                                                                        Case "CountryCode"
                                                                                            partiesObj.CountryCode = FifthLevelNode.InnerText.Trim
                                                                                    End Select
                                                                                Next
                                                                        End Select
                                                                    End If
                                                                Next
                                                                objCertificateOfOrigin.Parties.Add(partiesObj)

                                                            Case "ManufacturerParty"
                                                                ' The manufacturer, keyed and typed MF, uses the
                                                                ' exporter's PartyDetail layout for its name, and
                                                                ' the consignee's AddressLine layout with city and
                                                                ' country children.
                                                                partiesObj = New TradEPermit.UC.Party(strJobNumber & strCRNumber & strUserID & "MF")
                                                                partiesObj.JobNumber = strJobNumber
                                                                partiesObj.CRNumber = strCRNumber
                                                                partiesObj.UserID = strUserID
                                                                partiesObj.Type = "MF"
                                                                For Each FourthLevelNode As Xml.XmlNode In FourthLevelNodeList
                                                                    Dim FifthLevelNodeList As Xml.XmlNodeList = FourthLevelNode.ChildNodes
                                                                    strName = FourthLevelNode.Name
                                                                    If Not strName = "#text" Then
                                                                        Select Case strName
                                                                            Case "PartyDetail"
                                                                                For Each FifthLevelNode As Xml.XmlNode In FifthLevelNodeList
                                                                                    Dim SixthLevelNodeList As Xml.XmlNodeList = FifthLevelNode.ChildNodes
                                                                                    strName = FifthLevelNode.Name
                                                                                    If Not strName = "#text" Then
                                                                                        Select Case strName
                                                                                            Case "PartyIdentification"
                                                                                                For Each SixthLevelNode As Xml.XmlNode In SixthLevelNodeList
                                                                                                    strName = SixthLevelNode.Name
                                                                                                    If Not strName = "#text" Then
                                                                                                        Select Case strName
                                                                                                            Case "ID"
                                                                                                                partiesObj.PartyCRNumber = FifthLevelNode.InnerText.Trim

                                                                                                        End Select
                                                                                                    End If
                                                                                                Next
                                                                                            Case "PartyName"
                                                                                                For Each SixthLevelNode As Xml.XmlNode In SixthLevelNodeList
                                                                                                    strName = SixthLevelNode.Name
                                                                                                    If Not strName = "#text" Then
                                                                                                        Select Case strName
                                                                                                            Case "Name"
                                                                                                                If Len(partiesObj.PartyName1) <= 0 Then
                                                                                                                    ' Same two-line, 35-character split as for the
                                                                                                                    ' consignee.
                                                                                                                    If Len(SixthLevelNode.InnerText.Trim) > 35 Then
                                                                                                                        partiesObj.PartyName1 = Mid(SixthLevelNode.InnerText.Trim, 1, 35)
                                                                                                                    Else
                                                                                                                        partiesObj.PartyName1 = SixthLevelNode.InnerText.Trim
                                                                                                                    End If
                                                                                                                ElseIf Len(partiesObj.PartyName2) <= 0 Then
                                                                                                                    If Len(SixthLevelNode.InnerText.Trim) > 70 Then
                                                                                                                        partiesObj.PartyName2 = Mid(SixthLevelNode.InnerText.Trim, 36, 35)
                                                                                                                    ElseIf Len(SixthLevelNode.InnerText.Trim) > 35 Then
                                                                                                                        partiesObj.PartyName2 = Mid(SixthLevelNode.InnerText.Trim, 36, 35)
                                                                                                                    Else
                                                                                                                        partiesObj.PartyName2 = SixthLevelNode.InnerText.Trim
                                                                                                                    End If
                                                                                                                End If
                                                                                                        End Select
                                                                                                    End If
                                                                                                Next

                                                                                        End Select
                                                                                    End If
                                                                                Next

                                                                            Case "AddressLine"
                                                                                For Each FifthLevelNode As Xml.XmlNode In FifthLevelNodeList
                                                                                    strName = FifthLevelNode.Name
                                                                                    Select Case strName
                                                                                        Case "Line"
                                                                                            ' The manufacturer keeps only two address lines,
                                                                                            ' filled as for the consignee.
                                                                                            If Len(partiesObj.PartyAddress1) <= 0 Then
                                                                                                partiesObj.PartyAddress1 = FifthLevelNode.InnerText.Trim
                                                                                            ElseIf Len(partiesObj.PartyAddress2) <= 0 Then
                                                                                                partiesObj.PartyAddress2 = FifthLevelNode.InnerText.Trim
                                                                                            End If
                                                                                        ' City, subdivision, postal zone and country come
                                                                                        ' from inside AddressLine, as for the consignee, and
                                                                                        ' the last of each wins.
                                                                                        Case "CityName"
                                                                                            partiesObj.CityName = FifthLevelNode.InnerText.Trim
                                                                                        Case "CountrySubentityCode"
                                                                                            partiesObj.CountrySubentityCode = FifthLevelNode.InnerText.Trim
                                                                                        Case "CountrySubentity"
                                                                                            partiesObj.CountrySubentity = FifthLevelNode.InnerText.Trim
                                                                                        Case "PostalZone"
                                                                                            partiesObj.PostalZone = FifthLevelNode.InnerText.Trim
                                                                                        Case "CountryCode"
                                                                                            partiesObj.CountryCode = FifthLevelNode.InnerText.Trim
                                                                                    End Select
                                                                                Next

                                                                        End Select

                                                                    End If
                                                                Next
                                                                ' The manufacturer is added once its element has
                                                                ' been read, even if no field was found, as every
                                                                ' party branch does.
                                                                objCertificateOfOrigin.Parties.Add(partiesObj)

                                                        End Select
                                                    End If
                                                Next

                                            Case "SupportingDocumentReference"
                                                ' At most 10 supporting document references are
                                                ' stored across the input; any further element is
                                                ' skipped whole. ThirdLevelNodeList here holds the
                                                ' children of SupportingDocumentReference itself, so
                                                ' DocumentID and Filename are its direct children.
                                                If docIndex < 10 Then
                                                    ' Each stored reference is a new object. Its
                                                    ' SequenceNumber is its count among stored
                                                    ' references, so the third stored reference gets 3
                                                    ' wherever it sits among the other sections.
                                                    Dim SupportingDocRefObj As New TradEPermit.UC.SupportingDocRef
                                                    SupportingDocRefObj.JobNumber = strJobNumber
                                                    SupportingDocRefObj.CRNumber = strCRNumber
                                                    SupportingDocRefObj.UserID = strUserID
                                                    SupportingDocRefObj.SequenceNumber = docIndex + 1
                                                    For Each FourthLevelNode As Xml.XmlNode In ThirdLevelNodeList
                                                        Dim Fifth As Xml.XmlNodeList = FourthLevelNode.ChildNodes
                                                        strName = FourthLevelNode.Name
                                                        If Not strName = "#text" Then
                                                            Select Case strName
                                                                Case "DocumentID"
                                                                    ' DocumentID and Filename are stored as trimmed
                                                                    ' text; a repeated one overwrites the earlier value.
                                                                    SupportingDocRefObj.DocumentID = FourthLevelNode.InnerText.Trim
                                                                Case "Filename"
                                                                    SupportingDocRefObj.FileName = FourthLevelNode.InnerText.Trim
                                                            End Select
                                                        End If
                                                    Next
                                                    ' The reference is added, and docIndex advanced,
                                                    ' even when neither DocumentID nor Filename was
                                                    ' present. An empty element therefore still uses one
                                                    ' of the ten slots.
                                                    objCertificateOfOrigin.SupportingDocRefs.Add(SupportingDocRefObj)
                                                    docIndex = docIndex + 1
                                                End If

                                            Case "Item"
                                                ' At most 50 items are stored; any further Item
                                                ' element is skipped whole, including its marks and
                                                ' descriptions. SequenceNumber starts as the item's
                                                ' position and is replaced by ItemSequenceNumeric
                                                ' when that element is present.
                                                If itemIndex < 50 Then

                                                    ' The item is added before its fields are filled, so
                                                    ' Items(itemIndex) names it: the first item is at
                                                    ' index 0 while itemIndex is 0, the second at 1.
                                                    objCertificateOfOrigin.Items.Add(New TradEPermit.UC.Item)
                                                    objCertificateOfOrigin.Items(itemIndex).JobNumber = strJobNumber
                                                    objCertificateOfOrigin.Items(itemIndex).CRNumber = strCRNumber
                                                    objCertificateOfOrigin.Items(itemIndex).UserID = strUserID
                                                    ' ItemNumber on the marks and descriptions below
                                                    ' uses itemIndex + 1, which is the item's position,
                                                    ' not ItemSequenceNumeric. The two agree only when
                                                    ' the input numbers its items 1, 2, 3 in order.
                                                    objCertificateOfOrigin.Items(itemIndex).SequenceNumber = itemIndex + 1


                                                    ' The Item element's own children are walked here;
                                                    ' no wrapper element sits between Item and its
                                                    ' fields.
                                                    For Each FourthLevelNode As Xml.XmlNode In ThirdLevelNodeList
                                                        Dim FifthLevelNodeList As Xml.XmlNodeList = FourthLevelNode.ChildNodes
                                                        strName = FourthLevelNode.Name
                                                        If Not strName = "#text" Then
                                                            Select Case strName

                                                                Case "ItemSequenceNumeric"
                                                                    objCertificateOfOrigin.Items(itemIndex).SequenceNumber = Convert.ToInt32(FourthLevelNode.InnerText.Trim)
                                                                Case "ItemHarmonizedSystemCode"
                                                                    ' ItemHarmonizedSystemCode fills the item's HSCode.
                                                                    ' The HarmonizedSystemCode inside ItemCertificate
                                                                    ' fills the separate CertificateHSCode.
                                                                    objCertificateOfOrigin.Items(itemIndex).HSCode = FourthLevelNode.InnerText.Trim
                                                                Case "HarmonizedSystemQuantity"
                                                                    objCertificateOfOrigin.Items(itemIndex).ItemQuantity = Convert.ToDouble(FourthLevelNode.InnerText.Trim)
                                                                    ' unitCode is taken only when it is the first
                                                                    ' attribute. An element without any attribute
                                                                    ' leaves the unit unset.
                                                                    If FourthLevelNode.Attributes.Count > 0 AndAlso FourthLevelNode.Attributes(0).Name = "unitCode" Then
                                                                        ' The attribute value is stored as given, without
                                                                        ' Trim. If unitCode comes second, for example after
                                                                        ' another attribute or a namespace declaration, the
                                                                        ' unit is not read.
                                                                        objCertificateOfOrigin.Items(itemIndex).ItemUOM = FourthLevelNode.Attributes(0).Value
                                                                    End If
                                                                Case "OriginCountry"
                                                                    objCertificateOfOrigin.Items(itemIndex).CountryOrigin = FourthLevelNode.InnerText.Trim
                                                                Case "ItemCIFFOBValue"
                                                                    ' The CIF/FOB amount is parsed like the quantity,
                                                                    ' under the same culture rule; empty text throws.
                                                                    objCertificateOfOrigin.Items(itemIndex).CIFFOBAmount = Convert.ToDouble(FourthLevelNode.InnerText.Trim)
                                                                Case "ShippingMarksInformation"
                                                                    ' At most 10 ShippingMarksInformation blocks are
                                                                    ' kept per item. marksIndex is reset after each item
                                                                    ' and doubles as the index into the new item's
                                                                    ' initially empty ItemMarksAndNumbers list.
                                                                    If marksIndex < 10 Then
                                                                        For Each FifthLevelNode As Xml.XmlNode In FifthLevelNodeList
                                                                            strName = FifthLevelNode.Name
                                                                            If Not strName = "#text" Then
                                                                                Select Case strName
                                                                                    ' Inside a ShippingMarksInformation block, only
                                                                                    ' ShippingMarks children are read.
                                                                                    Case "ShippingMarks"
                                                                                        objCertificateOfOrigin.Items(itemIndex).ItemMarksAndNumbers.Add(New TradEPermit.UC.ItemMarksAndNumbers)
                                                                                        objCertificateOfOrigin.Items(itemIndex).ItemMarksAndNumbers(marksIndex).JobNumber = strJobNumber
                                                                                        objCertificateOfOrigin.Items(itemIndex).ItemMarksAndNumbers(marksIndex).CRNumber = strCRNumber
                                                                                        objCertificateOfOrigin.Items(itemIndex).ItemMarksAndNumbers(marksIndex).UserID = strUserID
                                                                                        ' The third marks block of the second item gives
                                                                                        ' ItemNumber 2 and SequenceNumber 3.
                                                                                        objCertificateOfOrigin.Items(itemIndex).ItemMarksAndNumbers(marksIndex).ItemNumber = itemIndex + 1
                                                                                        objCertificateOfOrigin.Items(itemIndex).ItemMarksAndNumbers(marksIndex).SequenceNumber = marksIndex + 1
                                                                                        ' MarksAndNumbers takes the trimmed text of
                                                                                        ' ShippingMarks, with any inner line breaks kept.
                                                                                        objCertificateOfOrigin.Items(itemIndex).ItemMarksAndNumbers(marksIndex).MarksAndNumbers = FifthLevelNode.InnerText.Trim
                                                                                End Select
                                                                            End If
                                                                        Next
                                                                        marksIndex = marksIndex + 1
                                                                    End If
                                                                Case "ItemCertificate"
                                                                    ' The children of ItemCertificate fill the item's
                                                                    ' own ItemCertificate object. Each one is optional,
                                                                    ' and names not listed below are ignored.
                                                                    For Each FifthLevelNode As Xml.XmlNode In FifthLevelNodeList
                                                                        Dim SixthLevelNodeList As Xml.XmlNodeList = FifthLevelNode.ChildNodes
                                                                        strName = FifthLevelNode.Name
                                                                        If Not strName = "#text" Then
                                                                            Select Case strName
                                                                                Case "ItemCertificateQuantity"
                                                                                    objCertificateOfOrigin.Items(itemIndex).ItemCertificate.ItemCertificateQuantity = Convert.ToDouble(FifthLevelNode.InnerText.Trim)
                                                                                    ' Same first-attribute rule for unitCode as for
                                                                                    ' HarmonizedSystemQuantity.
                                                                                    If FifthLevelNode.Attributes.Count > 0 AndAlso FifthLevelNode.Attributes(0).Name = "unitCode" Then
                                                                                        objCertificateOfOrigin.Items(itemIndex).ItemCertificate.ItemCertificateUOM = FifthLevelNode.Attributes(0).Value
                                                                                    End If

                                                                                Case "ItemValue"
                                                                                    objCertificateOfOrigin.Items(itemIndex).ItemCertificate.ItemValue = Convert.ToDouble(FifthLevelNode.InnerText.Trim)
                                                                                Case "ItemCertificateDescription"
                                                                                    ' Up to 10 descriptions are kept per item, numbered
                                                                                    ' from 1 within that item. Each description takes up
                                                                                    ' to five Line children into Description1 to
                                                                                    ' Description5 in order. A sixth Line is dropped,
                                                                                    ' and a blank Line leaves its slot for the next one.
                                                                                    ' DescriptionType is always "CDS" on this path.
                                                                                    If descriptionIndex < 10 Then
                                                                                        ' The description is added before its fields are
                                                                                        ' set, so ItemDescriptions(descriptionIndex) names
                                                                                        ' it. This holds because each new item starts with
                                                                                        ' an empty list and descriptionIndex is set back to
                                                                                        ' 0 after every item.
                                                                                        objCertificateOfOrigin.Items(itemIndex).ItemCertificate.ItemDescriptions.Add(New TradEPermit.UC.ItemCertificateDescription)
                                                                                        objCertificateOfOrigin.Items(itemIndex).ItemCertificate.ItemDescriptions(descriptionIndex).JobNumber = strJobNumber
                                                                                        objCertificateOfOrigin.Items(itemIndex).ItemCertificate.ItemDescriptions(descriptionIndex).CRNumber = strCRNumber
                                                                                        objCertificateOfOrigin.Items(itemIndex).ItemCertificate.ItemDescriptions(descriptionIndex).UserID = strUserID
                                                                                        objCertificateOfOrigin.Items(itemIndex).ItemCertificate.ItemDescriptions(descriptionIndex).ItemNumber = itemIndex + 1
                                                                                        ' The second description of item 3 gets ItemNumber 3
                                                                                        ' and SequenceNumber 2.
                                                                                        objCertificateOfOrigin.Items(itemIndex).ItemCertificate.ItemDescriptions(descriptionIndex).SequenceNumber = descriptionIndex + 1
                                                                                        objCertificateOfOrigin.Items(itemIndex).ItemCertificate.ItemDescriptions(descriptionIndex).DescriptionType = "CDS"
                                                                                        For Each SixthLevelNode As Xml.XmlNode In SixthLevelNodeList
                                                                                            ' Only children named Line fill description slots;
                                                                                            ' text nodes and other names fail this test.
                                                                                            If SixthLevelNode.Name.Equals("Line") Then

                                                                                                ' Len treats Nothing as 0, so a slot that was never
                                                                                                ' set is filled the same way as one holding an empty
                                                                                                ' string.
                                                                                                If Len(objCertificateOfOrigin.Items(itemIndex).ItemCertificate.ItemDescriptions(descriptionIndex).Description1) = 0 Then
                                                                                                    objCertificateOfOrigin.Items(itemIndex).ItemCertificate.ItemDescriptions(descriptionIndex).Description1 = SixthLevelNode.InnerText.Trim
                                                                                                ElseIf Len(objCertificateOfOrigin.Items(itemIndex).ItemCertificate.ItemDescriptions(descriptionIndex).Description2) = 0 Then
                                                                                                    objCertificateOfOrigin.Items(itemIndex).ItemCertificate.ItemDescriptions(descriptionIndex).Description2 = SixthLevelNode.InnerText.Trim
                                                                                                ElseIf Len(objCertificateOfOrigin.Items(itemIndex).ItemCertificate.ItemDescriptions(descriptionIndex).Description3) = 0 Then
                                                                                                    objCertificateOfOrigin.Items(itemIndex).ItemCertificate.ItemDescriptions(descriptionIndex).Description3 = SixthLevelNode.InnerText.Trim
                                                                                                ElseIf Len(objCertificateOfOrigin.Items(itemIndex).ItemCertificate.ItemDescriptions(descriptionIndex).Description4) = 0 Then
                                                                                                    objCertificateOfOrigin.Items(itemIndex).ItemCertificate.ItemDescriptions(descriptionIndex).Description4 = SixthLevelNode.InnerText.Trim
                                                                                                ElseIf Len(objCertificateOfOrigin.Items(itemIndex).ItemCertificate.ItemDescriptions(descriptionIndex).Description5) = 0 Then
                                                                                                    objCertificateOfOrigin.Items(itemIndex).ItemCertificate.ItemDescriptions(descriptionIndex).Description5 = SixthLevelNode.InnerText.Trim
                                                                                                End If
                                                                                            End If

                                                                                        Next
                                                                                        ' descriptionIndex advances only for a stored
                                                                                        ' description, so the eleventh and later
                                                                                        ' descriptions of an item change nothing.
                                                                                        descriptionIndex = descriptionIndex + 1
                                                                                    End If

                                                                                Case "ManufacturerCostDate"
                                                                                    ' Read as yyyyMMdd from the first eight characters,
                                                                                    ' the same way as DepartureDate.
                                                                                    objCertificateOfOrigin.Items(itemIndex).ItemCertificate.ManufacturingCostDate = New Date(Convert.ToInt32(FifthLevelNode.InnerText.Trim.Substring(0, 4)), _
                                                                                                                                Convert.ToInt32(FifthLevelNode.InnerText.Trim.Substring(4, 2)), _
                                                                                                                                Convert.ToInt32(FifthLevelNode.InnerText.Trim.Substring(6, 2)))
                                                                                Case "TextileCategoryCode"
                                                                                    objCertificateOfOrigin.Items(itemIndex).ItemCertificate.TextileCategoryCode = FifthLevelNode.InnerText.Trim
                                                                                Case "TextileQuotaQuantity"
                                                                                    ' Parsed as Double under the current culture, like
                                                                                    ' the other quantities; empty text throws.
                                                                                    objCertificateOfOrigin.Items(itemIndex).ItemCertificate.TextileQuotaQuantity = Convert.ToDouble(FifthLevelNode.InnerText.Trim)
                                                                                    ' Same first-attribute rule for unitCode as for
                                                                                    ' HarmonizedSystemQuantity.
                                                                                    If FifthLevelNode.Attributes.Count > 0 AndAlso FifthLevelNode.Attributes(0).Name = "unitCode" Then
                                                                                        objCertificateOfOrigin.Items(itemIndex).ItemCertificate.TextileQuotaUOM = FifthLevelNode.Attributes(0).Value
                                                                                    End If
                                                                                Case "ItemInvoiceNumber"
                                                                                    ' The invoice number is trimmed text; the invoice
                                                                                    ' date next to it is parsed as yyyyMMdd.
                                                                                    objCertificateOfOrigin.Items(itemIndex).ItemCertificate.ItemInvoiceNumber = FifthLevelNode.InnerText.Trim
                                                                                Case "ItemInvoiceDate"
                                                                                    ' Read as yyyyMMdd from the first eight characters,
                                                                                    ' the same way as DepartureDate.
                                                                                    objCertificateOfOrigin.Items(itemIndex).ItemCertificate.ItemInvoiceDate = New Date(Convert.ToInt32(FifthLevelNode.InnerText.Trim.Substring(0, 4)), _
                                                                                                                                Convert.ToInt32(FifthLevelNode.InnerText.Trim.Substring(4, 2)), _
                                                                                                                                Convert.ToInt32(FifthLevelNode.InnerText.Trim.Substring(6, 2)))

                                                                                Case "OriginCriterion"
                                                                                    ' Up to three OriginCriterion values per item fill
                                                                                    ' OriginCriterion1 to OriginCriterion3 in order; a
                                                                                    ' fourth is dropped. A blank value leaves its slot
                                                                                    ' for the next one.
                                                                                    If Len(objCertificateOfOrigin.Items(itemIndex).ItemCertificate.OriginCriterion1) = 0 Then
                                                                                        ' Values "A", blank, "B" give OriginCriterion1 "A"
                                                                                        ' and OriginCriterion2 "B", leaving OriginCriterion3
                                                                                        ' empty.
                                                                                        objCertificateOfOrigin.Items(itemIndex).ItemCertificate.OriginCriterion1 = FifthLevelNode.InnerText.Trim
                                                                                    ElseIf Len(objCertificateOfOrigin.Items(itemIndex).ItemCertificate.OriginCriterion2) = 0 Then
                                                                                        objCertificateOfOrigin.Items(itemIndex).ItemCertificate.OriginCriterion2 = FifthLevelNode.InnerText.Trim
                                                                                    ElseIf Len(objCertificateOfOrigin.Items(itemIndex).ItemCertificate.OriginCriterion3) = 0 Then
                                                                                        objCertificateOfOrigin.Items(itemIndex).ItemCertificate.OriginCriterion3 = FifthLevelNode.InnerText.Trim
                                                                                    End If
                                                                                Case "HarmonizedSystemCode"
                                                                                    objCertificateOfOrigin.Items(itemIndex).ItemCertificate.CertificateHSCode = FifthLevelNode.InnerText.Trim
                                                                                Case "ContentPercent"
                                                                                    ' Must be a whole number; a value such as "40.5"
                                                                                    ' throws.
                                                                                    objCertificateOfOrigin.Items(itemIndex).ItemCertificate.ContentPercent = Convert.ToInt32(FifthLevelNode.InnerText.Trim)
                                                                            End Select

                                                                        End If

                                                                    Next


                                                            End Select
                                                        End If
                                                    Next
                                                    ' Resets the per-item counters so the next item's
                                                    ' marks and descriptions start at index 0 of its own
                                                    ' empty lists.
                                                    rowIndex = 0
                                                    descriptionIndex = 0
                                                    marksIndex = 0

                                                    itemIndex = itemIndex + 1
                                                End If

                                            Case "Summary"
                                                ' Summary is a single object, so a second Summary
                                                ' section overwrites the values of the first.
                                                For Each FourthLevelNode As Xml.XmlNode In ThirdLevelNodeList
                                                    Dim FifthLevelNodeList As Xml.XmlNodeList = FourthLevelNode.ChildNodes
                                                    strName = FourthLevelNode.Name
                                                    If Not strName = "#text" Then
                                                        Select Case strName

                                                            Case "NumberOfItems"
                                                                ' NumberOfItems is stored as given and is not
                                                                ' checked against Items, which holds at most 50
                                                                ' entries.
                                                                objCertificateOfOrigin.Summary.NumberOfItems = Convert.ToInt32(FourthLevelNode.InnerText.Trim)
                                                            Case "TotalCIFFOBValue"
                                                                ' TotalCIFFOBValue is stored as given. It is not
                                                                ' compared with the sum of the items' CIFFOBAmount.
                                                                objCertificateOfOrigin.Summary.TotalCIFFOBAmount = Convert.ToDouble(FourthLevelNode.InnerText.Trim)
                                                            Case "TotalOuterPack"
                                                                ' The number comes from the element's text and the
                                                                ' unit from its attribute. The two are independent,
                                                                ' so the value can be set while the unit stays
                                                                ' empty.
                                                                objCertificateOfOrigin.Summary.TotalOuterPackValue = Convert.ToDouble(FourthLevelNode.InnerText.Trim)
                                                                ' Same first-attribute rule for unitCode as for item
                                                                ' quantities.
                                                                If FourthLevelNode.Attributes.Count > 0 AndAlso FourthLevelNode.Attributes(0).Name = "unitCode" Then
                                                                    objCertificateOfOrigin.Summary.TotalOuterPackUOM = FourthLevelNode.Attributes(0).Value
                                                                End If

                                                            Case "TotalGrossWeight"
                                                                ' Gross weight is parsed as Double under the current
                                                                ' culture; its unit follows the same attribute rule.
                                                                objCertificateOfOrigin.Summary.TotalGrossWeightValue = Convert.ToDouble(FourthLevelNode.InnerText.Trim)
                                                                ' Same first-attribute rule for unitCode as for item
                                                                ' quantities.
                                                                If FourthLevelNode.Attributes.Count > 0 AndAlso FourthLevelNode.Attributes(0).Name = "unitCode" Then
                                                                    objCertificateOfOrigin.Summary.TotalGrossWeightUOM = FourthLevelNode.Attributes(0).Value
                                                                End If

                                                        End Select
                                                    End If
                                                Next
                                        End Select
                                    End If

                                Next
                                ' Reset after each CertificateOfOrigin element, while itemIndex,
                                ' docIndex and remarksIndex carry over.
                                rowIndex = 0
                        End Select
                    End If
                End If
            Next


            ' Set after the loop, so it replaces any MessageType read from CommonAccessReference;
            ' the saved message type is always "COODEC". DeclarantID is likewise forced to
            ' strRecipientID.
            objCertificateOfOrigin.Header.MessageType = "COODEC"
            objCertificateOfOrigin.Header.DeclarantID = strRecipientID

            ' The permit ID is stored even when it is empty. TaskID is set to "API" only when a
            ' permit ID was supplied; otherwise it is left as it was.
            objCertificateOfOrigin.TradeNetMessage.ReceivedInterchangeNumber = strPermitId
            If Not (String.IsNullOrEmpty(strPermitId)) Then
                objCertificateOfOrigin.TradeNetMessage.TaskID = "API"
            End If
            ' TradeNetMessage gets the same fixed type, so neither copy keeps the text read from
            ' CommonAccessReference.
            objCertificateOfOrigin.TradeNetMessage.MessageType = "COODEC"
            ' This uses the local clock time, not UTC.
            objCertificateOfOrigin.TradeNetMessage.DateCreated = DateTime.Now
            ' Every declaration saved by this method starts with MessageStatus "I" and
            ' PermitPrintIndicator False, whatever the input held.
            objCertificateOfOrigin.TradeNetMessage.MessageStatus = "I"
            objCertificateOfOrigin.TradeNetMessage.PermitPrintIndicator = False

            ' Save runs before the audit write. If the audit write throws, the declaration is
            ' already saved, yet the function still returns False with an error message.
            objCertificateOfOrigin.Save()

            ' Write into Audit trail
            Dim objAuditTrail1 As New Reports
            ' The entry records the CR number, the user, the action "CreateDeclaration - New" and
            ' the job number with the message type, for example "Save Document References :
            ' J1/COODEC".
            objAuditTrail1.Write_Audit_Trail(strCRNumber, strUserID, "CreateDeclaration - New", "Save Document References : " & strJobNumber & "/COODEC")
            objAuditTrail1 = Nothing
            saveCertificateOfOrigin = True
        Catch ex As Exception
            ' The function keeps its default result of False on this path. A typical message reads
            ' "JobNumber:J1; Field:EntryYear; Error: Input string was not in a correct format."
            ' The partly filled objCertificateOfOrigin is left as it is, and nothing added before
            ' the failure is removed.
            vstrErrorMessage = "JobNumber:" & strJobNumber & "; Field:" & strName & "; Error: " & ex.Message
        End Try
    End Function

#End Region


End Class
