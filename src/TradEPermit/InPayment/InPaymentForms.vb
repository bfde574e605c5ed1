Namespace Global.TradEPermit.InPayment

    ''' <summary>
    ''' Shows and saves the In Payment declaration it is given.
    ''' </summary>
    Public Class frmInPaymentDeclaration
        Inherits frmPermitDeclaration

        Public Sub New(ByVal objInPayment As TradEPermit.UC.InPayment)
            MyBase.New(objInPayment)
        End Sub
    End Class

    Public Class frmInPaymentExplorer
        Inherits frmPermitExplorer

        ''' <summary>
        ''' Lists IPTDEC declarations; the explorer below lists the IPTPMT permits issued for them.
        ''' </summary>
        Public Sub New()
            MyBase.New("IPTDEC - In Payment Declarations", "IPTDEC")
        End Sub
    End Class

    Public Class frmInPaymentPermitExplorer
        Inherits frmPermitExplorer

        Public Sub New()
            MyBase.New("IPTPMT - In Payment Permits", "IPTPMT")
        End Sub
    End Class
End Namespace
