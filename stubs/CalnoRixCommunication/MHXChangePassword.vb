' Stands in for the TradeNet mailbox-exchange client's change of the 90-day mailbox password: shows the mailbox it
' was given; no hub is connected.
Namespace Global.CalnoRixCommunication

    Public Class MHXChangePassword
        Inherits Form

        Public Sub New(ByVal strMailboxID As String)
            MHXStandIn.Build(Me, "TradeNet Change 90 Days Password", New String(,) {{"Mailbox ID", strMailboxID}})
        End Sub

    End Class

End Namespace
