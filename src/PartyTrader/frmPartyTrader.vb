Namespace Global.PartyTrader

    ''' <summary>The edit form of a UEN Party/Trader Profile: adds or updates the record it is given.</summary>
    Public Class frmPartyTrader
        Inherits CalnoRix.Windows.Control.Base.frmCodeMaintenance

        Public Sub New(ByVal objRecord As TradEConnectUC.PartyTrader)
            MyBase.New("UEN Party/Trader Profile", objRecord, New String() {"InhouseShortCode"})
        End Sub
    End Class
End Namespace
