Namespace Global.TradEConnectUC

    ''' <summary>A unit of measurement (ttec_unit_of_measurement_code), keyed by UOMCode.</summary>
    Public Class UnitOfMeasurement
        Inherits BusinessBase

        Public Sub New()
            MyBase.New("ttec_unit_of_measurement_code", "UOM_Code")
        End Sub

        Public Property UOMCode As String
        Public Property UOMDescription As String
    End Class
End Namespace
