Namespace Global.TradEPermit.Cancel

    ''' <summary>A cancellation: the update its caller builds with indicator CNL, shown and saved.</summary>
    Public Class frmCancellation
        Inherits frmPermitDeclaration

        ''' <summary>objUpdate is an InPaymentUpdate, InNonPaymentUpdate, OutwardUpdate or TranshipmentMovementUpdate.</summary>
        Public Sub New(ByVal objUpdate As TradEPermit.UC.DeclarationRecord)
            MyBase.New(objUpdate)
        End Sub
    End Class
End Namespace
