Imports TradEConnectDC

Namespace Global.TradEConnectUC

    ''' <summary>
    ''' A current exchange rate (ttec_currency_exchange_rate), keyed by CurrencyCode. Saving a rate for a currency that
    ''' has one moves the replaced rate to the old list (ttec_currency_exchange_rate_old, stamped with the move time).
    ''' </summary>
    Public Class CurrencyExchangeRate
        Inherits BusinessBase

        Public Sub New()
            MyBase.New("ttec_currency_exchange_rate", "Currency_Code")
        End Sub

        Public Property CurrencyCode As String
        Public Property CurrencyName As String
        Public Property ExchangeRate As Double
        Public Property EffectiveDate As Date

        Public Overrides Sub Save()
            DBHelper.ExecuteNonQuery("INSERT INTO ttec_currency_exchange_rate_old (Currency_Code, Currency_Name, Exchange_Rate, EffectiveDate, Time_Stamp) " & _
                "SELECT Currency_Code, Currency_Name, Exchange_Rate, EffectiveDate, @p1 FROM ttec_currency_exchange_rate WHERE Currency_Code = @p0", CurrencyCode, Now)
            DBHelper.ExecuteNonQuery("DELETE FROM ttec_currency_exchange_rate WHERE Currency_Code = @p0", CurrencyCode)
            MyBase.Save()
        End Sub
    End Class
End Namespace
