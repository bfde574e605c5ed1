' Placeholder (owned by issue 8): frmInPaymentUpdatePermitExplorer, with only the members its callers use
Namespace Global.TradEPermit.InPaymentUpdate

    Public Class frmInPaymentUpdatePermitExplorer
        Inherits System.Windows.Forms.Form
        Public Function Bind_Controls(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Property DisplayCRNumber As Object
        Public Property DisplayMailboxID As Object
        Public Property DisplayUserID As Object
        Public Property TaskName As Object
    End Class
End Namespace
