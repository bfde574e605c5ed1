Namespace Global.TradEPermit.InPaymentUpdate

    Public Class frmInPaymentUpdateExplorer
        Inherits frmPermitExplorer

        Public Sub New()
            MyBase.New("IPTUPD - In Payment Update Declarations", "IPTUPD")
        End Sub
    End Class

    Public Class frmInPaymentUpdatePermitExplorer
        Inherits frmPermitExplorer

        Public Sub New()
            MyBase.New("IPTUPT - In Payment Update Permits", "IPTUPT")
        End Sub
    End Class

    ''' <summary>
    ''' Picks an IPTPMT permit to amend; the refund reference form uses the same permit type and
    ''' differs only in its second argument.
    ''' </summary>
    Public Class frmInPaymentUpdateReference
        Inherits frmPermitReference

        Public Sub New()
            MyBase.New("IPTUPD - In Payment Permit Amendment", "Amendment", "IPTPMT")
        End Sub
    End Class
End Namespace
