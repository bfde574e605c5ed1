Namespace Global.TradEPermit.UC

    ''' <summary>
    ''' One row in Declaration.CargoTransportEquipments. It carries its own JobNumber, CRNumber and
    ''' UserID, and the setters accept them as given without comparing them to the owning
    ''' declaration.
    ''' </summary>
    Public Class CargoTransportEquipment
        Inherits PermitRecord

        Private mstrCRNumber As String
        Public Property CRNumber() As String
            Get
                Return mstrCRNumber
            End Get
            Set(ByVal Value As String)
                mstrCRNumber = Value
            End Set
        End Property
        Private mstrEquipmentID As String
        Public Property EquipmentID() As String
            Get
                Return mstrEquipmentID
            End Get
            Set(ByVal Value As String)
                mstrEquipmentID = Value
            End Set
        End Property
        ''' <summary>
        ''' An Integer, so weights are whole numbers within Integer range. A fractional value has to
        ''' be rounded before it is stored, and a weight that is never set reads as 0.
        ''' </summary>
        Private mintEquipmentWeightMeasureNumeric As Integer
        Public Property EquipmentWeightMeasureNumeric() As Integer
            Get
                Return mintEquipmentWeightMeasureNumeric
            End Get
            Set(ByVal Value As Integer)
                mintEquipmentWeightMeasureNumeric = Value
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
        ''' Starts at 0. Nothing in this class keeps sequence numbers unique or ordered across the
        ''' list, so any numbering is left to the code that fills the list.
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
        Private mstrSizeCode As String
        Public Property SizeCode() As String
            Get
                Return mstrSizeCode
            End Get
            Set(ByVal Value As String)
                mstrSizeCode = Value
            End Set
        End Property
        ''' <summary>
        ''' SizeTypeCode is stored apart from SizeCode and TypeCode. Setting one does not touch the
        ''' others, so the three can disagree after a partial edit.
        ''' </summary>
        Private mstrSizeTypeCode As String
        Public Property SizeTypeCode() As String
            Get
                Return mstrSizeTypeCode
            End Get
            Set(ByVal Value As String)
                mstrSizeTypeCode = Value
            End Set
        End Property
        ''' <summary>
        ''' A single string holds the seal ID. There is no list of seals on a row.
        ''' </summary>
        Private mstrTransportEquipmentSealID As String
        Public Property TransportEquipmentSealID() As String
            Get
                Return mstrTransportEquipmentSealID
            End Get
            Set(ByVal Value As String)
                mstrTransportEquipmentSealID = Value
            End Set
        End Property
        Private mstrTypeCode As String
        Public Property TypeCode() As String
            Get
                Return mstrTypeCode
            End Get
            Set(ByVal Value As String)
                mstrTypeCode = Value
            End Set
        End Property
        ''' <summary>
        ''' Like JobNumber and CRNumber, this is a per-row copy of the identity, stored as given.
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
