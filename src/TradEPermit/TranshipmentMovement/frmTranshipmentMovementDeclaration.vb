' Placeholder (owned by issue 8): TradEPermit.TranshipmentMovement.frmTranshipmentMovementDeclaration with the members pnlDataAdapterExplorer, frmMain and pnlMain call.
Namespace Global.TradEPermit.TranshipmentMovement
    Public Class frmTranshipmentMovementDeclaration
        Inherits System.Windows.Forms.Form

        Public Property RecordType As String
        Public Property CRNumber As String
        Public Property UserID As String
        Public Property MailboxID As String

        Public Sub New(ByVal objTranshipmentMovement As Global.TradEPermit.UC.TranshipmentMovement)
            Throw New NotImplementedException("Pending")
        End Sub

        Public Sub Bind_Controls()
            Throw New NotImplementedException("Pending")
        End Sub
    End Class
End Namespace
