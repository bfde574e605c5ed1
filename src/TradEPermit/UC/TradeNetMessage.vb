Namespace Global.TradEPermit.UC

    ''' <summary>The message record of a declaration (ttec_ted_trade_net_message): type, status and dates.</summary>
    Public Class TradeNetMessage
        Inherits PermitRecord

        ''' <summary>
        ''' This is not a property, so it is never a column. Only LoadRecord reads it, to decide on
        ''' the Message_Type filter.
        ''' </summary>
        Private mbolMatchMessageType As Boolean

        Private mstrJobNumber As String
        ''' <summary>
        ''' LoadRecord sets this to Nothing when no row matches, which tells the caller the message
        ''' is missing.
        ''' </summary>
        Public Property JobNumber() As String
            Get
                Return mstrJobNumber
            End Get
            Set(ByVal Value As String)
                mstrJobNumber = Value
            End Set
        End Property
        Private mstrCRNumber As String
        Public Property CRNumber() As String
            Get
                Return mstrCRNumber
            End Get
            Set(ByVal Value As String)
                mstrCRNumber = Value
            End Set
        End Property
        Private mstrUserID As String
        Public Property UserID() As String
            Get
                Return mstrUserID
            End Get
            Set(ByVal Value As String)
                mstrUserID = Value
            End Set
        End Property
        Private mstrMessageType As String
        Public Property MessageType() As String
            Get
                Return mstrMessageType
            End Get
            Set(ByVal Value As String)
                mstrMessageType = Value
            End Set
        End Property
        Private mstrMessageStatus As String
        Public Property MessageStatus() As String
            Get
                Return mstrMessageStatus
            End Get
            Set(ByVal Value As String)
                mstrMessageStatus = Value
            End Set
        End Property
        Private mdteDateCreated As Date
        ''' <summary>
        ''' The base constructor leaves this at the Date default, and on load it is filled through
        ''' Convert.ChangeType.
        ''' </summary>
        Public Property DateCreated() As Date
            Get
                Return mdteDateCreated
            End Get
            Set(ByVal Value As Date)
                mdteDateCreated = Value
            End Set
        End Property
        Private mbolPermitPrintIndicator As Boolean
        ''' <summary>
        ''' Stored as the Boolean column Permit_Print_Indicator; it is False until set or loaded.
        ''' </summary>
        Public Property PermitPrintIndicator() As Boolean
            Get
                Return mbolPermitPrintIndicator
            End Get
            Set(ByVal Value As Boolean)
                mbolPermitPrintIndicator = Value
            End Set
        End Property
        Private mstrReceivedInterchangeNumber As String
        Public Property ReceivedInterchangeNumber() As String
            Get
                Return mstrReceivedInterchangeNumber
            End Get
            Set(ByVal Value As String)
                mstrReceivedInterchangeNumber = Value
            End Set
        End Property
        Private mstrTaskID As String
        Public Property TaskID() As String
            Get
                Return mstrTaskID
            End Get
            Set(ByVal Value As String)
                mstrTaskID = Value
            End Set
        End Property

        ''' <summary>
        ''' Runs the base parameterless constructor, so Strings start as "" and the base keys stay
        ''' "".
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>For LoadRecord: the message under these keys, of this message type when bolMatchMessageType is True.</summary>
        Public Sub New(ByVal strJobNumber As String, ByVal strCRNumber As String, ByVal strUserID As String, ByVal strMessageType As String, ByVal bolMatchMessageType As Boolean)
            ' These are assigned after the base constructor, so they replace its "" defaults. The
            ' base keys stay "", because only properties are set here.
            JobNumber = strJobNumber
            CRNumber = strCRNumber
            UserID = strUserID
            MessageType = strMessageType
            mbolMatchMessageType = bolMatchMessageType
        End Sub

        ''' <summary>Reads the stored message; JobNumber is Nothing when there is none.</summary>
        Public Sub LoadRecord()
            ' Queries by the properties, not the base keys, with @p0 to @p2 for JobNumber,
            ' CRNumber and UserID.
            Dim strSQL As String = "SELECT * FROM " & TableName(GetType(TradeNetMessage)) & " WHERE Job_Number = @p0 AND CR_Number = @p1 AND User_ID = @p2"
            ' @p3 appears only when the flag is set, but all four values are passed either way on
            ' the next line.
            If mbolMatchMessageType Then strSQL &= " AND Message_Type = @p3"
            Dim dtRows As DataTable = TradEConnectDC.DBHelper.GetDataTable(strSQL, JobNumber, CRNumber, UserID, MessageType)
            If dtRows.Rows.Count = 0 Then
                JobNumber = Nothing
            Else
                ' Only the first row is read. With no ORDER BY, which row comes first when several
                ' match is left to the database.
                ReadRow(Me, dtRows.Rows(0))
            End If
        End Sub
    End Class
End Namespace
