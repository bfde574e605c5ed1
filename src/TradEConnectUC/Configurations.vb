' Placeholder (owned by issue 3): the members the party/trader panels' report builders call.
Namespace Global.TradEConnectUC

    Public Class Configurations

        Public Sub New(ByVal bolLoadAll As Boolean)
            Throw New NotImplementedException("Pending")
        End Sub

        Default Public ReadOnly Property Item(ByVal intIndex As Integer) As Configuration
            Get
                Throw New NotImplementedException("Pending")
            End Get
        End Property
    End Class
End Namespace
