Namespace Global.TradEPermit.UC

    ''' <summary>
    ''' Holds one row of processing codes for a declaration header as plain properties over
    ''' PermitRecord; no property validates or derives anything, so each value is exactly what the
    ''' caller last assigned.
    ''' </summary>
    Public Class HeaderCustomsProcessingCode
        Inherits PermitRecord

        ''' <summary>
        ''' Starts at 0 like every Integer field here; the two sequence numbers are stored
        ''' independently and nothing relates one to the other.
        ''' </summary>
        Private mintAdditionalSequenceNumber As Integer
        Public Property AdditionalSequenceNumber() As Integer
            Get
                Return mintAdditionalSequenceNumber
            End Get
            Set(ByVal Value As Integer)
                mintAdditionalSequenceNumber = Value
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
        Private mstrJobNumber As String
        Public Property JobNumber() As String
            Get
                Return mstrJobNumber
            End Get
            Set(ByVal Value As String)
                mstrJobNumber = Value
            End Set
        End Property
        ''' <summary>
        ''' The three processing code strings are declared in the order One, Three, Two, but each is
        ''' a separate field and stays Nothing until set.
        ''' </summary>
        Private mstrProcessingCodeOne As String
        Public Property ProcessingCodeOne() As String
            Get
                Return mstrProcessingCodeOne
            End Get
            Set(ByVal Value As String)
                mstrProcessingCodeOne = Value
            End Set
        End Property
        Private mstrProcessingCodeThree As String
        Public Property ProcessingCodeThree() As String
            Get
                Return mstrProcessingCodeThree
            End Get
            Set(ByVal Value As String)
                mstrProcessingCodeThree = Value
            End Set
        End Property
        Private mstrProcessingCodeTwo As String
        Public Property ProcessingCodeTwo() As String
            Get
                Return mstrProcessingCodeTwo
            End Get
            Set(ByVal Value As String)
                mstrProcessingCodeTwo = Value
            End Set
        End Property
        ''' <summary>
        ''' Also 0 until assigned; a caller that never sets it reads 0, not an error.
        ''' </summary>
        Private mintSequenceNumber As Integer
        Public Property SequenceNumber() As Integer
            Get
                Return mintSequenceNumber
            End Get
            Set(ByVal Value As Integer)
                mintSequenceNumber = Value
            End Set
        End Property
        ''' <summary>
        ''' No constructor here sets UserID, JobNumber or CRNumber, so each stays Nothing unless a
        ''' caller assigns it.
        ''' </summary>
        Private mstrUserID As String
        Public Property UserID() As String
            Get
                Return mstrUserID
            End Get
            Set(ByVal Value As String)
                mstrUserID = Value
            End Set
        End Property
    End Class
End Namespace
