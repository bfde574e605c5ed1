' Placeholder (owned by issue 8): frmInPaymentDeclaration, with only the members its callers use
Namespace Global.TradEPermit.InPayment

    Public Class frmInPaymentDeclaration
        Inherits System.Windows.Forms.Form
        Public Function Bind_Controls(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Property CRNumber As Object
        Public Property MailboxID As Object
        Public Property RecordType As Object
        Public Property UserID As Object
        Public Sub New()
        End Sub
        Public Sub New(ParamArray args() As Object)
            Throw New NotImplementedException("Pending")
        End Sub
    End Class
End Namespace
