' Placeholder (owned by issue 8): TradEPermit.InNonPayment.frmInNonPaymentDeclaration with the members pnlDataAdapterExplorer, frmMain and pnlMain call.
Namespace Global.TradEPermit.InNonPayment
    Public Class frmInNonPaymentDeclaration
        Inherits System.Windows.Forms.Form

        Public Property RecordType As String
        Public Property CRNumber As String
        Public Property UserID As String
        Public Property MailboxID As String

        Public Sub New(ByVal objInNonPayment As Global.TradEPermit.UC.InNonPayment)
            Throw New NotImplementedException("Pending")
        End Sub

        Public Sub Bind_Controls()
            Throw New NotImplementedException("Pending")
        End Sub
    End Class
End Namespace
