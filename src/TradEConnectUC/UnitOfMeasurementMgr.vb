Namespace Global.TradEConnectUC

    ''' <summary>The cached units of measurement, keyed by UOMCode.</summary>
    Public Class UnitOfMeasurementMgr
        Inherits BusinessMgr(Of UnitOfMeasurementMgr, UnitOfMeasurement)
    End Class
End Namespace
