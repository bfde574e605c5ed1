Namespace Global.TradEPermit.UC

    ''' <summary>The message record of a declaration (ttec_ted_trade_net_message): type, status and dates.</summary>
    Public Class TradeNetMessage
        Inherits PermitRecord

        Private mbolMatchMessageType As Boolean

        Public Property JobNumber As String
        Public Property CRNumber As String
        Public Property UserID As String
        Public Property MessageType As String
        Public Property MessageStatus As String
        Public Property DateCreated As Date
        Public Property PermitPrintIndicator As Boolean
        Public Property ReceivedInterchangeNumber As String
        Public Property TaskID As String

        Public Sub New()
        End Sub

        ''' <summary>For LoadRecord: the message under these keys, of this message type when bolMatchMessageType is True.</summary>
        Public Sub New(ByVal strJobNumber As String, ByVal strCRNumber As String, ByVal strUserID As String, ByVal strMessageType As String, ByVal bolMatchMessageType As Boolean)
            JobNumber = strJobNumber
            CRNumber = strCRNumber
            UserID = strUserID
            MessageType = strMessageType
            mbolMatchMessageType = bolMatchMessageType
        End Sub

        ''' <summary>Reads the stored message; JobNumber is Nothing when there is none.</summary>
        Public Sub LoadRecord()
            Dim strSQL As String = "SELECT * FROM " & TableName(GetType(TradeNetMessage)) & " WHERE Job_Number = @p0 AND CR_Number = @p1 AND User_ID = @p2"
            If mbolMatchMessageType Then strSQL &= " AND Message_Type = @p3"
            Dim dtRows As DataTable = TradEConnectDC.DBHelper.GetDataTable(strSQL, JobNumber, CRNumber, UserID, MessageType)
            If dtRows.Rows.Count = 0 Then
                JobNumber = Nothing
            Else
                ReadRow(Me, dtRows.Rows(0))
            End If
        End Sub
    End Class
End Namespace
