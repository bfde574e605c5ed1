Namespace Global.TradEPermit.Cancel

    ''' <summary>A cancellation: the update its caller builds with indicator CNL, shown and saved.</summary>
    Public Class frmCancellation
        Inherits frmPermitDeclaration

        Public Sub New(ByVal objUpdate As TradEPermit.UC.InPaymentUpdate)
            MyBase.New(objUpdate)
        End Sub

        Public Sub New(ByVal objUpdate As TradEPermit.UC.InNonPaymentUpdate)
            MyBase.New(objUpdate)
        End Sub

        Public Sub New(ByVal objUpdate As TradEPermit.UC.OutwardUpdate)
            MyBase.New(objUpdate)
        End Sub

        Public Sub New(ByVal objUpdate As TradEPermit.UC.TranshipmentMovementUpdate)
            MyBase.New(objUpdate)
        End Sub
    End Class
End Namespace
