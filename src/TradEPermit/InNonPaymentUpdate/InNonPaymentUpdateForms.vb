Namespace Global.TradEPermit.InNonPaymentUpdate

    Public Class frmInNonPaymentUpdateExplorer
        Inherits frmPermitExplorer

        Public Sub New()
            MyBase.New("INPUPD - In Non Payment Update Declarations", "INPUPD")
        End Sub
    End Class

    Public Class frmInNonPaymentUpdatePermitExplorer
        Inherits frmPermitExplorer

        Public Sub New()
            MyBase.New("INPUPT - In Non Payment Update Permits", "INPUPT")
        End Sub
    End Class

    ''' <summary>
    ''' Picks an INPPMT permit to amend; the second argument names the kind of update and the third
    ''' the permit type it applies to.
    ''' </summary>
    Public Class frmInNonPaymentUpdateReference
        Inherits frmPermitReference

        Public Sub New()
            MyBase.New("INPUPD - In Non Payment Permit Amendment", "Amendment", "INPPMT")
        End Sub
    End Class
End Namespace
