' Stands in for the TradeNet mailbox-exchange client's send dialog: shows what it was given; no hub is connected.
Namespace Global.CalnoRixCommunication

    Public Class MHXSend
        Inherits Form

        Public Sub New(ByVal strCRNumber As String, ByVal strUserID As String, ByVal strRecipientMailbox As String, ByVal strMailboxID As String, ByVal strMessageStatus As String)
            MHXStandIn.Build(Me, "TradeNet Send", New String(,) {{"CR Number", strCRNumber}, {"User ID", strUserID},
                {"Recipient Mailbox", strRecipientMailbox}, {"Mailbox ID", strMailboxID}, {"Message Status", strMessageStatus}})
        End Sub

    End Class

End Namespace
