Namespace Global.TradEPermit.UC

    ''' <summary>
    ''' Writable properties are the columns of ttec_ted_transport. On insert, JobNumber, CRNumber
    ''' and UserID are replaced by the keys. Every String property starts as "" from the base
    ''' constructor.
    ''' </summary>
    Public Class Transport
        Inherits PermitRecord

        Private mdteArrivalDate As Date
        ''' <summary>
        ''' The base constructor sets only Strings, so Dates start at the Date default, and they are
        ''' filled on load through Convert.ChangeType.
        ''' </summary>
        Public Property ArrivalDate() As Date
            Get
                Return mdteArrivalDate
            End Get
            Set(ByVal Value As Date)
                mdteArrivalDate = Value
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
        Private mdteDepartureDate As Date
        Public Property DepartureDate() As Date
            Get
                Return mdteDepartureDate
            End Get
            Set(ByVal Value As Date)
                mdteDepartureDate = Value
            End Set
        End Property
        Private mstrDirection As String
        ''' <summary>
        ''' A single word, so the column is simply Direction.
        ''' </summary>
        Public Property Direction() As String
            Get
                Return mstrDirection
            End Get
            Set(ByVal Value As String)
                mstrDirection = Value
            End Set
        End Property
        Private mstrDischargePort As String
        Public Property DischargePort() As String
            Get
                Return mstrDischargePort
            End Get
            Set(ByVal Value As String)
                mstrDischargePort = Value
            End Set
        End Property
        Private mstrFinalDestinationCountry As String
        Public Property FinalDestinationCountry() As String
            Get
                Return mstrFinalDestinationCountry
            End Get
            Set(ByVal Value As String)
                mstrFinalDestinationCountry = Value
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
        Private mstrLoadingFinalPort As String
        Public Property LoadingFinalPort() As String
            Get
                Return mstrLoadingFinalPort
            End Get
            Set(ByVal Value As String)
                mstrLoadingFinalPort = Value
            End Set
        End Property
        Private mstrLoadingNextPort As String
        Public Property LoadingNextPort() As String
            Get
                Return mstrLoadingNextPort
            End Get
            Set(ByVal Value As String)
                mstrLoadingNextPort = Value
            End Set
        End Property
        Private mstrLoadingPort As String
        Public Property LoadingPort() As String
            Get
                Return mstrLoadingPort
            End Get
            Set(ByVal Value As String)
                mstrLoadingPort = Value
            End Set
        End Property
        Private mstrMAWBOUCROBLNumber As String
        ''' <summary>
        ''' The capital run stays whole up to "Number", giving the column MAWBOUCROBL_Number.
        ''' </summary>
        Public Property MAWBOUCROBLNumber() As String
            Get
                Return mstrMAWBOUCROBLNumber
            End Get
            Set(ByVal Value As String)
                mstrMAWBOUCROBLNumber = Value
            End Set
        End Property
        Private mdblNetRegisterTonnage As Double
        ''' <summary>
        ''' Stored as Net_Register_Tonnage; it starts at 0.
        ''' </summary>
        Public Property NetRegisterTonnage() As Double
            Get
                Return mdblNetRegisterTonnage
            End Get
            Set(ByVal Value As Double)
                mdblNetRegisterTonnage = Value
            End Set
        End Property
        Private mintSequenceNumber As Integer
        ''' <summary>
        ''' The value set here is kept when this row is written under the plain keys. When the keys
        ''' include a list position under Sequence_Number, that position is stored instead.
        ''' </summary>
        Public Property SequenceNumber() As Integer
            Get
                Return mintSequenceNumber
            End Get
            Set(ByVal Value As Integer)
                mintSequenceNumber = Value
            End Set
        End Property
        Private mstrTowingVesselID As String
        ''' <summary>
        ''' Stored as Towing_Vessel_ID; "ID" stays together because no lower-case letter follows it.
        ''' </summary>
        Public Property TowingVesselID() As String
            Get
                Return mstrTowingVesselID
            End Get
            Set(ByVal Value As String)
                mstrTowingVesselID = Value
            End Set
        End Property
        Private mstrTowingVesselName As String
        Public Property TowingVesselName() As String
            Get
                Return mstrTowingVesselName
            End Get
            Set(ByVal Value As String)
                mstrTowingVesselName = Value
            End Set
        End Property
        Private mstrTransportID As String
        Public Property TransportID() As String
            Get
                Return mstrTransportID
            End Get
            Set(ByVal Value As String)
                mstrTransportID = Value
            End Set
        End Property
        Private mstrTransportModeCode As String
        ''' <summary>
        ''' Stored as Transport_Mode_Code; a NULL in the stored row leaves the current value on
        ''' load.
        ''' </summary>
        Public Property TransportModeCode() As String
            Get
                Return mstrTransportModeCode
            End Get
            Set(ByVal Value As String)
                mstrTransportModeCode = Value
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
        Private mstrVesselLocationCode As String
        ''' <summary>
        ''' Vessel_Location_Code and Vessel_Location_Name are separate columns, each filled on load
        ''' only when present in the result.
        ''' </summary>
        Public Property VesselLocationCode() As String
            Get
                Return mstrVesselLocationCode
            End Get
            Set(ByVal Value As String)
                mstrVesselLocationCode = Value
            End Set
        End Property
        Private mstrVesselLocationName As String
        Public Property VesselLocationName() As String
            Get
                Return mstrVesselLocationName
            End Get
            Set(ByVal Value As String)
                mstrVesselLocationName = Value
            End Set
        End Property
        Private mstrVesselName As String
        Public Property VesselName() As String
            Get
                Return mstrVesselName
            End Get
            Set(ByVal Value As String)
                mstrVesselName = Value
            End Set
        End Property
        Private mstrVesselNationality As String
        ''' <summary>
        ''' Stored as Vessel_Nationality. The column order in the INSERT follows GetProperties, not
        ''' the order in this file.
        ''' </summary>
        Public Property VesselNationality() As String
            Get
                Return mstrVesselNationality
            End Get
            Set(ByVal Value As String)
                mstrVesselNationality = Value
            End Set
        End Property
        Private mstrVesselType As String
        Public Property VesselType() As String
            Get
                Return mstrVesselType
            End Get
            Set(ByVal Value As String)
                mstrVesselType = Value
            End Set
        End Property
    End Class
End Namespace
