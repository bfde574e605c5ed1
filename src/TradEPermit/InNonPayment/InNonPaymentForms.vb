Namespace Global.TradEPermit.InNonPayment

    ''' <summary>
    ''' Shows and saves the In Non Payment declaration it is given.
    ''' </summary>
    Public Class frmInNonPaymentDeclaration
        Inherits frmPermitDeclaration

        Public Sub New(ByVal objInNonPayment As TradEPermit.UC.InNonPayment)
            MyBase.New(objInNonPayment)
        End Sub
    End Class

    Public Class frmInNonPaymentExplorer
        Inherits frmPermitExplorer

        ''' <summary>
        ''' Lists INPDEC declarations; the explorer below lists the INPPMT permits issued for them.
        ''' </summary>
        Public Sub New()
            MyBase.New("INPDEC - In Non Payment Declarations", "INPDEC")
        End Sub
    End Class

    Public Class frmInNonPaymentPermitExplorer
        Inherits frmPermitExplorer

        Public Sub New()
            MyBase.New("INPPMT - In Non Payment Permits", "INPPMT")
        End Sub
    End Class
End Namespace
