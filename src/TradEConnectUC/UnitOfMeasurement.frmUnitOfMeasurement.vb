' Placeholder (owned by issue 6): frmUnitOfMeasurement, with only the members its callers use
Namespace Global.TradEConnectUC

    Partial Public Class UnitOfMeasurement
        Public Class frmUnitOfMeasurement
            Inherits System.Windows.Forms.Form
        End Class
    End Class
End Namespace
