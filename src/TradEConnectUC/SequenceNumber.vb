Imports CalnoRix.Utilities
Imports TradEConnectDC

Namespace Global.TradEConnectUC

    ''' <summary>
    ''' One job-number range of a company (ttec_sequence_number), keyed by CompanyCRNumber and SequenceRangeType
    ''' (SEQRANGE_A .. SEQRANGE_U, the account's MailboxTypeForSequence), with the last sequence issued and its date.
    ''' </summary>
    Public Class SequenceNumber
        Private mstrCompanyCRNumber As String = ""
        Public Property CompanyCRNumber() As String
            Get
                Return mstrCompanyCRNumber
            End Get
            Set(ByVal Value As String)
                mstrCompanyCRNumber = Value
            End Set
        End Property
        Private mstrSequenceRangeType As String = ""
        Public Property SequenceRangeType() As String
            Get
                Return mstrSequenceRangeType
            End Get
            Set(ByVal Value As String)
                mstrSequenceRangeType = Value
            End Set
        End Property
        ''' <summary>
        ''' Start, end and current sequence default to 0, which FillFromRow also uses for null
        ''' columns. A 0 therefore stands for both unset and null.
        ''' </summary>
        Private mintPermitStartSequence As Integer
        Public Property PermitStartSequence() As Integer
            Get
                Return mintPermitStartSequence
            End Get
            Set(ByVal Value As Integer)
                mintPermitStartSequence = Value
            End Set
        End Property
        Private mintPermitEndSequence As Integer
        Public Property PermitEndSequence() As Integer
            Get
                Return mintPermitEndSequence
            End Get
            Set(ByVal Value As Integer)
                mintPermitEndSequence = Value
            End Set
        End Property
        ''' <summary>
        ''' PermitSequence holds the last number issued. No code here checks it against
        ''' PermitStartSequence or PermitEndSequence.
        ''' </summary>
        Private mintPermitSequence As Integer
        Public Property PermitSequence() As Integer
            Get
                Return mintPermitSequence
            End Get
            Set(ByVal Value As Integer)
                mintPermitSequence = Value
            End Set
        End Property
        ''' <summary>
        ''' Starts at CalnoRixConstant.MinDate, the same value FillFromRow uses for a null date. An
        ''' unused range therefore reads the same whether it is new or loaded.
        ''' </summary>
        Private mdtePermitSequenceDate As Date = CalnoRixConstant.MinDate
        Public Property PermitSequenceDate() As Date
            Get
                Return mdtePermitSequenceDate
            End Get
            Set(ByVal Value As Date)
                mdtePermitSequenceDate = Value
            End Set
        End Property

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Sets just the two key fields, which is all LoadRecord needs before it can be called.
        ''' </summary>
        Public Sub New(ByVal strCompanyCRNumber As String, ByVal strSequenceRangeType As String)
            CompanyCRNumber = strCompanyCRNumber
            SequenceRangeType = strSequenceRangeType
        End Sub

        ''' <summary>Loads the range; a company without this range is an error.</summary>
        Public Sub LoadRecord()
            ' Selects by both key columns. If several rows matched, only the first is used.
            Dim dtRange As DataTable = DBHelper.GetDataTable("SELECT * FROM ttec_sequence_number WHERE Company_CR_Number = @p0 " &
                "AND Sequence_Range_Type = @p1", CompanyCRNumber, SequenceRangeType)
            ' An empty result raises an error naming the range type and CR number, and leaves the
            ' fields unchanged.
            If dtRange.Rows.Count = 0 Then
                Throw New CalnoRixException("Sequence number range " & SequenceRangeType & " not found for CR Number " & CompanyCRNumber & ".")
            End If
            FillFromRow(dtRange.Rows(0))
        End Sub

        ''' <summary>
        ''' Copies one row into the fields. The two key columns are converted with CStr without a
        ''' null check, while each of the four range columns falls back to 0 or MinDate when null.
        ''' </summary>
        Friend Sub FillFromRow(ByVal drRange As DataRow)
            CompanyCRNumber = CStr(drRange("Company_CR_Number"))
            SequenceRangeType = CStr(drRange("Sequence_Range_Type"))
            ' For example, a row with start 1, end 999, sequence 57 and a null date loads as 1,
            ' 999, 57 and CalnoRixConstant.MinDate.
            If IsDBNull(drRange("Permit_Start_Sequence")) Then
                PermitStartSequence = 0
            Else
                PermitStartSequence = CInt(drRange("Permit_Start_Sequence"))
            End If
            If IsDBNull(drRange("Permit_End_Sequence")) Then
                PermitEndSequence = 0
            Else
                PermitEndSequence = CInt(drRange("Permit_End_Sequence"))
            End If
            If IsDBNull(drRange("Permit_Sequence")) Then
                PermitSequence = 0
            Else
                PermitSequence = CInt(drRange("Permit_Sequence"))
            End If
            If IsDBNull(drRange("Permit_Sequence_Date")) Then
                PermitSequenceDate = CalnoRixConstant.MinDate
            Else
                PermitSequenceDate = CDate(drRange("Permit_Sequence_Date"))
            End If
        End Sub

        ''' <summary>
        ''' Inserts a new row with all six fields plus the current time as Time_Stamp. It does not
        ''' check whether the key pair already exists.
        ''' </summary>
        Public Sub Save()
            DBHelper.ExecuteNonQuery("INSERT INTO ttec_sequence_number (Company_CR_Number, Sequence_Range_Type, " &
                "Permit_Start_Sequence, Permit_End_Sequence, Permit_Sequence, Permit_Sequence_Date, Time_Stamp) " &
                "VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6)", CompanyCRNumber, SequenceRangeType, PermitStartSequence,
                PermitEndSequence, PermitSequence, PermitSequenceDate, Now)
        End Sub

        ''' <summary>Stores the last sequence issued and its date.</summary>
        Public Sub Update()
            ' Writes only Permit_Sequence, Permit_Sequence_Date and a fresh Time_Stamp for the key
            ' pair. The start and end bounds are not changed, so a new PermitStartSequence or
            ' PermitEndSequence set on the object is not written here.
            DBHelper.ExecuteNonQuery("UPDATE ttec_sequence_number SET Permit_Sequence = @p0, Permit_Sequence_Date = @p1, " &
                "Time_Stamp = @p2 WHERE Company_CR_Number = @p3 AND Sequence_Range_Type = @p4", PermitSequence,
                PermitSequenceDate, Now, CompanyCRNumber, SequenceRangeType)
        End Sub
    End Class
End Namespace
