Namespace Global.TradEPermit.TranshipmentMovementUpdate

    Public Class frmTranshipmentMovementUpdateExplorer
        Inherits frmPermitExplorer

        Public Sub New()
            ' The code argument repeats the caption's prefix, so keep the two in step when either
            ' changes.
            MyBase.New("TNPUPD - Transhipment/Movement Update Declarations", "TNPUPD")
        End Sub
    End Class

    Public Class frmTranshipmentMovementUpdatePermitExplorer
        Inherits frmPermitExplorer

        Public Sub New()
            MyBase.New("TNPUPT - Transhipment/Movement Update Permits", "TNPUPT")
        End Sub
    End Class

    Public Class frmTranshipmentMovementUpdateReference
        Inherits frmPermitReference

        Public Sub New()
            ' The third argument is TNPPMT, the code used by the non-update permit explorer, not
            ' this form's own TNPUPD prefix. "Amendment" sits between the caption and that code.
            MyBase.New("TNPUPD - Transhipment/Movement Permit Amendment", "Amendment", "TNPPMT")
        End Sub
    End Class
End Namespace
