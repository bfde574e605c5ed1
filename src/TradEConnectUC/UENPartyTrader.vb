Namespace Global.TradEConnectUC

    ''' <summary>A party or trader of the CR-number profile (ttec_uen_party_trader): the same fields as PartyTrader.</summary>
    Public Class UENPartyTrader
        Inherits PartyTrader

        Public Sub New()
            MyBase.New("ttec_uen_party_trader")
        End Sub

        ''' <summary>The edit form of a Party/Trader Profile: adds or updates the record it is given.</summary>
        Public Class frmUENPartyTrader
            Inherits CalnoRix.Windows.Control.Base.frmCodeMaintenance

            Public Sub New(ByVal objRecord As UENPartyTrader)
                MyBase.New("Party/Trader Profile", objRecord, New String() {"InhouseShortCode"})
            End Sub
        End Class
    End Class
End Namespace
