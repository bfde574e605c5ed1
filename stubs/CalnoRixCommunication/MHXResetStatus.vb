' Stands in for the TradeNet mailbox-exchange client's reset of the send status: shows what it was given; no hub is
' connected.
Namespace Global.CalnoRixCommunication

    Public Class MHXResetStatus
        Inherits Form

        Public Sub New(ByVal strCRNumber As String, ByVal strUserID As String, ByVal strStatus As String)
            MHXStandIn.Build(Me, "TradeNet Reset Send Status", New String(,) {{"CR Number", strCRNumber}, {"User ID", strUserID}, {"Status", strStatus}})
        End Sub

    End Class

End Namespace
