Namespace Global.UnitOfMeasurement

    ''' <summary>The edit form of a Unit of Measurement Code: adds or updates the record it is given.</summary>
    Public Class frmUnitOfMeasurement
        Inherits CalnoRix.Windows.Control.Base.frmCodeMaintenance

        Public Sub New(ByVal objRecord As TradEConnectUC.UnitOfMeasurement)
            MyBase.New("Unit of Measurement Code", objRecord, New String() {"UOMCode"})
        End Sub
    End Class
End Namespace
