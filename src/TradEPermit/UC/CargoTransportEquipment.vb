Namespace Global.TradEPermit.UC

    Public Class CargoTransportEquipment
        Inherits PermitRecord

        Public Property CRNumber As String
        Public Property EquipmentID As String
        Public Property EquipmentWeightMeasureNumeric As Integer
        Public Property JobNumber As String
        Public Property SequenceNumber As Integer
        Public Property SizeCode As String
        Public Property SizeTypeCode As String
        Public Property TransportEquipmentSealID As String
        Public Property TypeCode As String
        Public Property UserID As String
    End Class
End Namespace
