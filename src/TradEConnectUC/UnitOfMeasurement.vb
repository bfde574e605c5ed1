Namespace Global.TradEConnectUC

    ''' <summary>A unit of measurement (ttec_unit_of_measurement_code), keyed by UOMCode.</summary>
    Public Class UnitOfMeasurement
        Inherits BusinessBase

        Public Sub New()
            MyBase.New("ttec_unit_of_measurement_code", "UOM_Code")
        End Sub

        Private mstrUOMCode As String
        Public Property UOMCode() As String
            Get
                Return mstrUOMCode
            End Get
            Set(ByVal Value As String)
                mstrUOMCode = Value
            End Set
        End Property
        Private mstrUOMDescription As String
        Public Property UOMDescription() As String
            Get
                Return mstrUOMDescription
            End Get
            Set(ByVal Value As String)
                mstrUOMDescription = Value
            End Set
        End Property

        ''' <summary>The edit form of a Unit of Measurement Code: adds or updates the record it is given.</summary>
        Public Class frmUnitOfMeasurement
            Inherits CalnoRix.Windows.Control.Base.frmCodeMaintenance

            Public Sub New(ByVal objRecord As UnitOfMeasurement)
                MyBase.New("Unit of Measurement Code", objRecord, New String() {"UOMCode"})
            End Sub
        End Class
    End Class
End Namespace
