Namespace Global.TradEConnectUC

    ''' <summary>A unit of measurement (ttec_unit_of_measurement_code), keyed by UOMCode.</summary>
    Public Class UnitOfMeasurement
        Inherits BusinessBase

        Public Sub New()
            MyBase.New("ttec_unit_of_measurement_code", "UOM_Code")
        End Sub

        Public Property UOMCode As String
        Public Property UOMDescription As String

        ''' <summary>The edit form of a Unit of Measurement Code: adds or updates the record it is given.</summary>
        Public Class frmUnitOfMeasurement
            Inherits CalnoRix.Windows.Control.Base.frmCodeMaintenance

            Public Sub New(ByVal objRecord As UnitOfMeasurement)
                MyBase.New("Unit of Measurement Code", objRecord, New String() {"UOMCode"})
            End Sub
        End Class
    End Class
End Namespace
