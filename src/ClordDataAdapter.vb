' Turns an inbound declaration message into saved permit records, stamping each with a job number.
' ProcessImportMessage makes sure an account is loaded and checks that it has a sequence range. It
' then takes a job number, either from the permit id or from CreateNewJobNumber, and passes the
' XML to saveTransactionSet. That routine sends each declaration element to a save routine for its
' kind and fills the matching read-only property. CreateNewJobNumber builds the date prefix with
' StringFormatDateNow and keeps a per-day counter in a SequenceNumber record. CreateSequenceRange
' writes the range rows that such counters are read from.
Imports TradEConnectDC
Imports TradEConnectUC
Imports System.Xml
Imports TradEPermit.UC

Partial Public Class CalnorixDataAdapter
    ''' <summary>
    ''' Set through the Account property or loaded on first use by ProcessImportMessage.
    ''' CreateNewJobNumber reads MailboxTypeForSequence from it, so it must be non-Nothing before a
    ''' job number is made.
    ''' </summary>
    Private mobjAccount As TradEConnectUC.Account

    Public Property Account() As TradEConnectUC.Account
        Get
            Return mobjAccount
        End Get
        Set(ByVal value As TradEConnectUC.Account)
            mobjAccount = value
        End Set
    End Property

    ''' <summary>
    ''' Each of these five is replaced only when saveTransactionSet meets a declaration of that
    ''' kind. The others keep whatever an earlier call on the same instance left in them, or
    ''' Nothing.
    ''' </summary>
    Private mobjInPayment As TradEPermit.UC.InPayment
    Private mobjInNonPayment As TradEPermit.UC.InNonPayment
    Private mobjOutward As TradEPermit.UC.Outward
    Private mobjTranshipmentMovement As TradEPermit.UC.TranshipmentMovement
    Private mobjCertificateOfOrigin As TradEPermit.UC.CertificateOfOrigin


    Public ReadOnly Property InPayment() As TradEPermit.UC.InPayment
        Get
            Return mobjInPayment
        End Get
    End Property

    Public ReadOnly Property InNonPayment() As TradEPermit.UC.InNonPayment
        Get
            Return mobjInNonPayment
        End Get
    End Property

    Public ReadOnly Property Outward() As TradEPermit.UC.Outward
        Get
            Return mobjOutward
        End Get
    End Property

    Public ReadOnly Property TranshipmentMovement() As TradEPermit.UC.TranshipmentMovement
        Get
            Return mobjTranshipmentMovement
        End Get
    End Property

    Public ReadOnly Property CertificateOfOrigin() As TradEPermit.UC.CertificateOfOrigin
        Get
            Return mobjCertificateOfOrigin
        End Get
    End Property

    Public ReadOnly Property MessageType() As String
        Get
            Return mstrMessageType
        End Get
    End Property

    Public ReadOnly Property DeclarationType() As String
        Get
            Return mstrDeclarationType
        End Get
    End Property

#Region "Create New Job Number"
    ''' <summary>
    ''' Gives the next job number for the account's sequence range as an 8-digit date followed by a
    ''' 4-digit sequence, and saves the consumed sequence back to the record. It throws if the
    ''' number cannot be formed or the range is used up.
    ''' </summary>
    Friend Function CreateNewJobNumber() As String
        Dim objSeqNumber As TradEConnectUC.SequenceNumber
        Dim strJobNumber As String = ""
        Dim lngPermitSequence As Integer = 0
        Dim strPadding As String = ""
        Dim objCLordException As CLord.Utilities.CLordException
        Dim strCurrentDate As String = ""

        Try
            ' The record is keyed by the company CR number and the account's
            ' MailboxTypeForSequence, so each account draws from the range stored under that
            ' value.
            objSeqNumber = New TradEConnectUC.SequenceNumber(pstrCRNumber, mobjAccount.MailboxTypeForSequence)
            objSeqNumber.LoadRecord()

            ' The counter restarts each day. On a later date than the stored one, the first number
            ' handed out is PermitStartSequence itself rather than start plus one, and the stored
            ' date moves to today.
            If Date.Compare(objSeqNumber.PermitSequenceDate, Date.Now.Date) = 0 Then
                lngPermitSequence = objSeqNumber.PermitSequence + 1
            Else
                objSeqNumber.PermitSequenceDate = Date.Now.Date
                lngPermitSequence = objSeqNumber.PermitStartSequence
            End If

            strCurrentDate = StringFormatDateNow()

            ' Left-pads to four digits. For example, a sequence of 42 has length 2, becomes "00" &
            ' "42" = "0042", and is appended to the date string.
            Select Case Len(lngPermitSequence.ToString)
                Case 1
                    strPadding = "000" & lngPermitSequence.ToString
                Case 2
                    strPadding = "00" & lngPermitSequence.ToString
                Case 3
                    strPadding = "0" & lngPermitSequence.ToString
                Case 4
                    strPadding = lngPermitSequence.ToString
            End Select
            strJobNumber = strCurrentDate & strPadding
            ' The date part is always 8 characters, so a valid job number needs exactly 4 sequence
            ' digits. A sequence of 10000 or more matches no case above, leaves the padding empty
            ' and fails this length check, as does a sequence past the end of the account's range.
            If Len(strJobNumber.Trim) <> 12 OrElse lngPermitSequence > objSeqNumber.PermitEndSequence Then
                objCLordException = New CLord.Utilities.CLordException("Invalid Job Number. Please check User Profile.")
                Throw objCLordException
            End If

            ' The counter is written only after the number passes validation, so a rejected number
            ' does not use up a sequence value.
            objSeqNumber.PermitSequence = lngPermitSequence
            objSeqNumber.Update()
        Catch ex As System.Exception
            Throw ex
        Finally
            objSeqNumber = Nothing
            lngPermitSequence = Nothing
            strPadding = Nothing
            strCurrentDate = Nothing
            objCLordException = Nothing
        End Try

        Return strJobNumber
    End Function

    ''' <summary>
    ''' Builds the current local date as year, two-digit month and two-digit day. For example, month
    ''' 3 gives strMonth "3", which has length 1 and becomes "03". A four-digit year therefore
    ''' yields the 8 characters that CreateNewJobNumber's length check relies on.
    ''' </summary>
    Private Function StringFormatDateNow() As String
        Dim strCurrentDate As String = ""
        Dim strMonth, strDay As String
        strMonth = ""
        strDay = ""

        Try
            strMonth = Date.Now.Month.ToString
            strDay = Date.Now.Day.ToString

            strCurrentDate = Date.Now.Year.ToString & _
                         IIf(Len(strMonth) = 1, "0" & strMonth, strMonth) & _
                         IIf(Len(strDay) = 1, "0" & strDay, strDay)
        Catch ex As System.Exception
            Throw ex
        Finally
            strMonth = Nothing
            strDay = Nothing
        End Try

        Return strCurrentDate
    End Function

    ''' <summary>
    ''' Writes the range rows for the company CR number. SEQRANGE_A spans the whole 1–9999 span.
    ''' SEQRANGE_B through SEQRANGE_U split that span into consecutive blocks of 500, the last
    ''' ending at 9999. No range goes past 9999, the largest value CreateNewJobNumber can pad to
    ''' four digits. No error handling: if a Save throws, rows saved before it remain and the later
    ''' ones are not written.
    ''' </summary>
    Private Sub CreateSequenceRange()
        Dim objSeqRange As TradEConnectUC.SequenceNumber

        objSeqRange = New TradEConnectUC.SequenceNumber()
        objSeqRange.CompanyCRNumber = pstrCRNumber
        objSeqRange.SequenceRangeType = "SEQRANGE_A"
        objSeqRange.PermitStartSequence = 1
        objSeqRange.PermitEndSequence = 9999
        objSeqRange.Save()
        objSeqRange = Nothing

        objSeqRange = New TradEConnectUC.SequenceNumber()
        objSeqRange.CompanyCRNumber = pstrCRNumber
        objSeqRange.SequenceRangeType = "SEQRANGE_B"
        objSeqRange.PermitStartSequence = 1
        objSeqRange.PermitEndSequence = 500
        objSeqRange.Save()
        objSeqRange = Nothing

        objSeqRange = New TradEConnectUC.SequenceNumber()
        objSeqRange.CompanyCRNumber = pstrCRNumber
        objSeqRange.SequenceRangeType = "SEQRANGE_C"
        objSeqRange.PermitStartSequence = 501
        objSeqRange.PermitEndSequence = 1000
        objSeqRange.Save()
        objSeqRange = Nothing

        objSeqRange = New TradEConnectUC.SequenceNumber()
        objSeqRange.CompanyCRNumber = pstrCRNumber
        objSeqRange.SequenceRangeType = "SEQRANGE_D"
        objSeqRange.PermitStartSequence = 1001
        objSeqRange.PermitEndSequence = 1500
        objSeqRange.Save()
        objSeqRange = Nothing

        objSeqRange = New TradEConnectUC.SequenceNumber()
        objSeqRange.CompanyCRNumber = pstrCRNumber
        objSeqRange.SequenceRangeType = "SEQRANGE_E"
        objSeqRange.PermitStartSequence = 1501
        objSeqRange.PermitEndSequence = 2000
        objSeqRange.Save()
        objSeqRange = Nothing

        objSeqRange = New TradEConnectUC.SequenceNumber()
        objSeqRange.CompanyCRNumber = pstrCRNumber
        objSeqRange.SequenceRangeType = "SEQRANGE_F"
        objSeqRange.PermitStartSequence = 2001
        objSeqRange.PermitEndSequence = 2500
        objSeqRange.Save()
        objSeqRange = Nothing

        objSeqRange = New TradEConnectUC.SequenceNumber()
        objSeqRange.CompanyCRNumber = pstrCRNumber
        objSeqRange.SequenceRangeType = "SEQRANGE_G"
        objSeqRange.PermitStartSequence = 2501
        objSeqRange.PermitEndSequence = 3000
        objSeqRange.Save()
        objSeqRange = Nothing

        objSeqRange = New TradEConnectUC.SequenceNumber()
        objSeqRange.CompanyCRNumber = pstrCRNumber
        objSeqRange.SequenceRangeType = "SEQRANGE_H"
        objSeqRange.PermitStartSequence = 3001
        objSeqRange.PermitEndSequence = 3500
        objSeqRange.Save()
        objSeqRange = Nothing

        objSeqRange = New TradEConnectUC.SequenceNumber()
        objSeqRange.CompanyCRNumber = pstrCRNumber
        objSeqRange.SequenceRangeType = "SEQRANGE_I"
        objSeqRange.PermitStartSequence = 3501
        objSeqRange.PermitEndSequence = 4000
        objSeqRange.Save()
        objSeqRange = Nothing

        objSeqRange = New TradEConnectUC.SequenceNumber()
        objSeqRange.CompanyCRNumber = pstrCRNumber
        objSeqRange.SequenceRangeType = "SEQRANGE_J"
        objSeqRange.PermitStartSequence = 4001
        objSeqRange.PermitEndSequence = 4500
        objSeqRange.Save()
        objSeqRange = Nothing

        objSeqRange = New TradEConnectUC.SequenceNumber()
        objSeqRange.CompanyCRNumber = pstrCRNumber
        objSeqRange.SequenceRangeType = "SEQRANGE_K"
        objSeqRange.PermitStartSequence = 4501
        objSeqRange.PermitEndSequence = 5000
        objSeqRange.Save()
        objSeqRange = Nothing

        objSeqRange = New TradEConnectUC.SequenceNumber()
        objSeqRange.CompanyCRNumber = pstrCRNumber
        objSeqRange.SequenceRangeType = "SEQRANGE_L"
        objSeqRange.PermitStartSequence = 5001
        objSeqRange.PermitEndSequence = 5500
        objSeqRange.Save()
        objSeqRange = Nothing

        objSeqRange = New TradEConnectUC.SequenceNumber()
        objSeqRange.CompanyCRNumber = pstrCRNumber
        objSeqRange.SequenceRangeType = "SEQRANGE_M"
        objSeqRange.PermitStartSequence = 5501
        objSeqRange.PermitEndSequence = 6000
        objSeqRange.Save()
        objSeqRange = Nothing

        objSeqRange = New TradEConnectUC.SequenceNumber()
        objSeqRange.CompanyCRNumber = pstrCRNumber
        objSeqRange.SequenceRangeType = "SEQRANGE_N"
        objSeqRange.PermitStartSequence = 6001
        objSeqRange.PermitEndSequence = 6500
        objSeqRange.Save()
        objSeqRange = Nothing

        objSeqRange = New TradEConnectUC.SequenceNumber()
        objSeqRange.CompanyCRNumber = pstrCRNumber
        objSeqRange.SequenceRangeType = "SEQRANGE_O"
        objSeqRange.PermitStartSequence = 6501
        objSeqRange.PermitEndSequence = 7000
        objSeqRange.Save()
        objSeqRange = Nothing

        objSeqRange = New TradEConnectUC.SequenceNumber()
        objSeqRange.CompanyCRNumber = pstrCRNumber
        objSeqRange.SequenceRangeType = "SEQRANGE_P"
        objSeqRange.PermitStartSequence = 7001
        objSeqRange.PermitEndSequence = 7500
        objSeqRange.Save()
        objSeqRange = Nothing

        objSeqRange = New TradEConnectUC.SequenceNumber()
        objSeqRange.CompanyCRNumber = pstrCRNumber
        objSeqRange.SequenceRangeType = "SEQRANGE_Q"
        objSeqRange.PermitStartSequence = 7501
        objSeqRange.PermitEndSequence = 8000
        objSeqRange.Save()
        objSeqRange = Nothing

        objSeqRange = New TradEConnectUC.SequenceNumber()
        objSeqRange.CompanyCRNumber = pstrCRNumber
        objSeqRange.SequenceRangeType = "SEQRANGE_R"
        objSeqRange.PermitStartSequence = 8001
        objSeqRange.PermitEndSequence = 8500
        objSeqRange.Save()
        objSeqRange = Nothing

        objSeqRange = New TradEConnectUC.SequenceNumber()
        objSeqRange.CompanyCRNumber = pstrCRNumber
        objSeqRange.SequenceRangeType = "SEQRANGE_S"
        objSeqRange.PermitStartSequence = 8501
        objSeqRange.PermitEndSequence = 9000
        objSeqRange.Save()
        objSeqRange = Nothing

        objSeqRange = New TradEConnectUC.SequenceNumber()
        objSeqRange.CompanyCRNumber = pstrCRNumber
        objSeqRange.SequenceRangeType = "SEQRANGE_T"
        objSeqRange.PermitStartSequence = 9001
        objSeqRange.PermitEndSequence = 9500
        objSeqRange.Save()
        objSeqRange = Nothing

        objSeqRange = New TradEConnectUC.SequenceNumber()
        objSeqRange.CompanyCRNumber = pstrCRNumber
        objSeqRange.SequenceRangeType = "SEQRANGE_U"
        objSeqRange.PermitStartSequence = 9501
        objSeqRange.PermitEndSequence = 9999
        objSeqRange.Save()
        objSeqRange = Nothing
    End Sub

#End Region

    ''' <summary>
    ''' Imports one message and reports success as the return value, with the reason for a failure
    ''' in vstrErrorMessage. Exceptions are caught here and turned into a False result, so callers
    ''' should check the return value rather than expect a throw.
    ''' </summary>
    Public Function ProcessImportMessage(ByVal strPermitId As String, ByVal strTradeNetMessage As String, ByRef vstrErrorMessage As String) As Boolean
        Dim strJobNumber As String = ""
        Dim lngPermitSequence As Integer = 0
        Dim objInPayment As TradEPermit.UC.InPayment
        Dim objInNonPayment As TradEPermit.UC.InNonPayment
        Dim objOutward As TradEPermit.UC.Outward
        Dim objTranshipmentMovement As TradEPermit.UC.TranshipmentMovement
        Dim objCertificateOfOrigin As TradEPermit.UC.CertificateOfOrigin
        Dim objCLordException As CLord.Utilities.CLordException
        Dim strErrorMessage As String

        Try
            ' Loads the account lazily from pstrCRNumber and pstrUserID on the first call. Later
            ' calls reuse the same account even if those values have since changed.
            If mobjAccount Is Nothing Then
                mobjAccount = New TradEConnectUC.Account()
                mobjAccount.CRNumber = pstrCRNumber
                mobjAccount.UserID = pstrUserID
                mobjAccount.LoadRecord()
            End If

            If Not mobjAccount Is Nothing Then
                ' An account with a blank MailboxTypeForSequence is refused before any number is
                ' drawn, because CreateNewJobNumber could not find a range for it.
                If Len(mobjAccount.MailboxTypeForSequence.Trim) = 0 Then
                    objCLordException = New CLord.Utilities.CLordException("No sequence number range assigned to this account. Please check Account Configuration.")
                    Throw objCLordException
                End If
            End If

            ' The setting decides whether a fresh sequence-based job number is made or the
            ' caller's permit id is used as is. A setting value that CBool cannot convert throws,
            ' and the catch below turns that into a False result.
            Dim IsCreateNewJobNumber As Boolean = CBool(CLord.Utilities.CLordRegReader.getUsefulLink("TradEConnect_DataIntegration_CreateNewJobNumber"))
            If IsCreateNewJobNumber Then
                strJobNumber = CreateNewJobNumber()
            Else
                strJobNumber = strPermitId
            End If
            ' This catches an empty permit id when no number is generated. It returns directly,
            ' without logging, unlike the exception path.
            If String.IsNullOrEmpty(strJobNumber) Then
                vstrErrorMessage = "No job number assigned to this permit. Please check Configuration."
                Return False
            End If

            If mobjAccount Is Nothing Then
                mobjAccount = New TradEConnectUC.Account(pstrUserID)
            End If

            ' If saveTransactionSet reports failure, its message is passed to the caller and the
            ' function ends without an explicit Return, so the result is the Boolean default,
            ' False.
            If saveTransactionSet(strTradeNetMessage, strPermitId, strJobNumber, objCLordException, strErrorMessage) Then
                Return True
            Else
                vstrErrorMessage = strErrorMessage
            End If
        Catch ex As System.Exception
            vstrErrorMessage = ex.Message
            ' The exception goes to the event log only when the current user is in the
            ' Administrator role, but it is always recorded through ErrorDatabase.
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CLord.Utilities.CLordExceptionEvent.Log(ex)
            End If
            ErrorDatabase.LogException(ex)
        Finally
            strJobNumber = Nothing
            objCLordException = Nothing
        End Try
    End Function

#Region "Data Integration"
    ''' <summary>
    ''' Loads the stored message row keyed by job number, CR number, user and type. The job number
    ''' counts as existing when that load leaves JobNumber set, and as absent when it leaves
    ''' JobNumber as Nothing.
    ''' </summary>
    Private Function checkJobNumberExist(ByVal strJobNumber As String, ByVal strCRNumber As String, ByVal strUserID As String, ByVal strMessageType As String) As Boolean
        Dim objMessage As TradEPermit.UC.TradeNetMessage
        objMessage = New TradEPermit.UC.TradeNetMessage(strJobNumber, strCRNumber, strUserID, strMessageType, True)
        objMessage.LoadRecord()
        If IsNothing(objMessage.JobNumber) Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Holds the code of the last declaration kind that saveTransactionSet matched and is exposed
    ''' through MessageType. If a message matches no kind, the value from an earlier call stays.
    ''' </summary>
    Private mstrMessageType As String
    Private mstrDeclarationType As String
    ''' <summary>
    ''' Parses the XML and, for each element under every TransactionSet, checks the job number and
    ''' hands off to the save routine for that element's kind. The result is that of the last
    ''' element whose kind matched, so an earlier False is overwritten by a later True. Failures
    ''' return False with vstrErrorMessage set, and in the exception path clExc is also set.
    ''' </summary>
    Private Function saveTransactionSet(ByVal strTradeNetMessage As String, ByVal strPermitId As String, ByVal strJobNumber As String, ByRef clExc As CLord.Utilities.CLordException, ByRef vstrErrorMessage As String) As Boolean
        Dim objXmlDoc As XmlDocument
        Dim strNodeName As String
        Dim objXmlNodeList As XmlNodeList
        Dim objChildXmlNodeList As XmlNodeList
        Dim objGrandChildXmlNodeList As XmlNodeList
        Dim strDeclarationType As String
        Dim strCRNumber, strUserID, strMailboxID As String

        Try
            Dim blnResult As Boolean
            objXmlDoc = New XmlDocument
            strUserID = pstrUserID
            strCRNumber = pstrCRNumber
            strMailboxID = pstrMailboxID
            'Load the message into object
            objXmlDoc.LoadXml(strTradeNetMessage)
            objXmlNodeList = objXmlDoc.GetElementsByTagName("TransactionSet")
            ' A message with no TransactionSet element is refused with this message.
            If objXmlNodeList.Count = 0 Then Throw New CLord.Utilities.CLordException("No TransactionSet in the message.")
            For Each objXmlNode As XmlNode In objXmlNodeList
                objChildXmlNodeList = objXmlNode.ChildNodes
                For Each objChildXmlNode As XmlNode In objChildXmlNodeList
                    objGrandChildXmlNodeList = objChildXmlNode.ChildNodes
                    strNodeName = objChildXmlNode.Name
                    'If string equal to text means null, do nothing
                    If strNodeName <> "#text" Then
                        If String.IsNullOrEmpty(strJobNumber) Then
                            ' The fallbacks always read the first child of the TransactionSet, not
                            ' the current one. If a JobNumber or MessageReference element is
                            ' missing there, the indexer gives Nothing and InnerText throws, which
                            ' ends in the catch block. Once set, the job number is kept for the
                            ' remaining elements.
                            strJobNumber = Trim(objChildXmlNodeList(0).ChildNodes(0)("JobNumber").InnerText)
                        End If
                        If String.IsNullOrEmpty(strJobNumber) Then
                            strJobNumber = Trim(objChildXmlNodeList(0).ChildNodes(0)("MessageReference").InnerText)
                        End If
                        If String.IsNullOrEmpty(strJobNumber) Then
                            Return False
                        End If

                        ' CommonAccessReference is passed as the message type for the duplicate
                        ' lookup. A job number can therefore be reused under a different
                        ' reference, but not twice under the same one.
                        strDeclarationType = Trim(objChildXmlNodeList(0).ChildNodes(0)("CommonAccessReference").InnerText)
                        If checkJobNumberExist(strJobNumber, strCRNumber, strUserID, strDeclarationType) = True Then
                            clExc = New CLord.Utilities.CLordException("Job Number " & strJobNumber & " is already exists in system.")

                            vstrErrorMessage = "Job Number " & strJobNumber & " is already exists in system."
                            Return False
                        End If

                        ' Each case records the type code, creates a new record object for the job
                        ' number, CR number and user, and passes the whole child list to the save
                        ' routine. An element name with no case leaves blnResult as it was.
                        Select Case strNodeName
                            Case "InPayment"
                                mstrMessageType = "IPTDEC"
                                mobjInPayment = New TradEPermit.UC.InPayment(strJobNumber, strCRNumber, strUserID)
                                blnResult = saveInPayment(mobjInPayment, strPermitId, strUserID, strJobNumber, strCRNumber, strMailboxID, objChildXmlNodeList, vstrErrorMessage)
                            Case "InNonPayment"
                                mstrMessageType = "INPDEC"
                                mobjInNonPayment = New TradEPermit.UC.InNonPayment(strJobNumber, strCRNumber, strUserID)
                                blnResult = saveInNonPayment(mobjInNonPayment, strPermitId, strUserID, strJobNumber, strCRNumber, strMailboxID, objChildXmlNodeList, vstrErrorMessage)
                            Case "Outward"
                                mstrMessageType = "OUTDEC"
                                mobjOutward = New TradEPermit.UC.Outward(strJobNumber, strCRNumber, strUserID)
                                blnResult = saveOutward(mobjOutward, strPermitId, strUserID, strJobNumber, strCRNumber, strMailboxID, objChildXmlNodeList, vstrErrorMessage)
                            Case "TranshipmentMovement"
                                mstrMessageType = "TNPDEC"
                                mobjTranshipmentMovement = New TradEPermit.UC.TranshipmentMovement(strJobNumber, strCRNumber, strUserID)
                                blnResult = saveTranshipmentMovement(mobjTranshipmentMovement, strPermitId, strUserID, strJobNumber, strCRNumber, strMailboxID, objChildXmlNodeList, vstrErrorMessage)
                            Case "CertificateOfOrigin"
                                mstrMessageType = "COODEC"
                                mobjCertificateOfOrigin = New TradEPermit.UC.CertificateOfOrigin(strJobNumber, strCRNumber, strUserID, "")
                                blnResult = saveCertificateOfOrigin(mobjCertificateOfOrigin, strPermitId, strUserID, strJobNumber, strCRNumber, strMailboxID, objChildXmlNodeList, vstrErrorMessage)
                        End Select
                    End If
                Next
            Next
            ' If every element is skipped or matches no case, blnResult keeps its default False.
            Return blnResult
        Catch ex As System.Exception
            ' The exception is turned into a returned error. clExc wraps its message with a
            ' prefix, vstrErrorMessage gets the bare message, and the function falls out with the
            ' default False.
            clExc = New CLord.Utilities.CLordException("TradEConnect Error - " & ex.Message)
            vstrErrorMessage = ex.Message
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CLord.Utilities.CLordExceptionEvent.Log(ex)
            End If
            ErrorDatabase.LogException(ex)
        End Try
    End Function
#End Region


End Class

''' <summary>The adapter under its other name.</summary>
Public Class ClordDataAdapter
    Inherits CalnorixDataAdapter
End Class
