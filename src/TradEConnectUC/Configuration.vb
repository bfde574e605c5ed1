' Placeholder (owned by issue 3): the members the party/trader panels' report builders call.
Namespace Global.TradEConnectUC

    Public Class Configuration
        Public Property CompanyName1 As String
        Public Property CompanyName2 As String
    End Class
End Namespace
