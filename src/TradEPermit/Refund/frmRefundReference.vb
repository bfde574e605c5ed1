Namespace Global.TradEPermit.Refund

    Public Class frmRefundReference
        Inherits frmPermitReference

        ''' <summary>
        ''' Uses IPTUPD and IPTPMT like the In Payment amendment form, so only the "Refund" argument
        ''' tells the two apart.
        ''' </summary>
        Public Sub New()
            MyBase.New("IPTUPD - In Payment Permit Refund", "Refund", "IPTPMT")
        End Sub
    End Class
End Namespace
