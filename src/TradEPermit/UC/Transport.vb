' Placeholder (owned by issue 7): Transport, with only the members its callers use
Namespace Global.TradEPermit.UC

    Public Class Transport
        Public Property ArrivalDate As Object
        Public Property CRNumber As Object
        Public Property DepartureDate As Object
        Public Property Direction As Object
        Public Property DischargePort As Object
        Public Property FinalDestinationCountry As Object
        Public Property JobNumber As Object
        Public Property LoadingFinalPort As Object
        Public Property LoadingNextPort As Object
        Public Property LoadingPort As Object
        Public Property MAWBOUCROBLNumber As Object
        Public Property NetRegisterTonnage As Object
        Public Property SequenceNumber As Object
        Public Property TowingVesselID As Object
        Public Property TowingVesselName As Object
        Public Property TransportID As Object
        Public Property TransportModeCode As Object
        Public Property UserID As Object
        Public Property VesselLocationCode As Object
        Public Property VesselLocationName As Object
        Public Property VesselName As Object
        Public Property VesselNationality As Object
        Public Property VesselType As Object
    End Class
End Namespace
