Namespace Global.TradEPermit.UC

    Public Class Transport
        Inherits PermitRecord

        Public Property ArrivalDate As Date
        Public Property CRNumber As String
        Public Property DepartureDate As Date
        Public Property Direction As String
        Public Property DischargePort As String
        Public Property FinalDestinationCountry As String
        Public Property JobNumber As String
        Public Property LoadingFinalPort As String
        Public Property LoadingNextPort As String
        Public Property LoadingPort As String
        Public Property MAWBOUCROBLNumber As String
        Public Property NetRegisterTonnage As Double
        Public Property SequenceNumber As Integer
        Public Property TowingVesselID As String
        Public Property TowingVesselName As String
        Public Property TransportID As String
        Public Property TransportModeCode As String
        Public Property UserID As String
        Public Property VesselLocationCode As String
        Public Property VesselLocationName As String
        Public Property VesselName As String
        Public Property VesselNationality As String
        Public Property VesselType As String
    End Class
End Namespace
