' Stands in for the TradeNet mailbox-exchange client's receive dialog and its direct permit receive: shows what it
' was given; no hub is connected.
Namespace Global.CalnoRixCommunication

    Public Class MHXRecv
        Inherits Form

        Private mstrValues(,) As String

        Public Sub New(ByVal strUserID As String, ByVal strCRNumber As String, ByVal strRecipientMailbox As String, ByVal strMailboxID As String)
            mstrValues = New String(,) {{"User ID", strUserID}, {"CR Number", strCRNumber},
                {"Recipient Mailbox", strRecipientMailbox}, {"Mailbox ID", strMailboxID}}
            MHXStandIn.Build(Me, "TradeNet Receive", mstrValues)
        End Sub

        Public Sub ReceivePermit()
            MessageBox.Show(MHXStandIn.Describe("TradeNet Receive Permit", mstrValues) & vbCrLf & MHXStandIn.NO_HUB,
                "TradeNet Receive Permit", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Sub

    End Class

End Namespace
