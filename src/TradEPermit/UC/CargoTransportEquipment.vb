' Placeholder (owned by issue 7): CargoTransportEquipment, with only the members its callers use
Namespace Global.TradEPermit.UC

    Public Class CargoTransportEquipment
    End Class
End Namespace
