Imports TradEConnectDC

Namespace Global.TradEConnectUC

    ''' <summary>
    ''' A current exchange rate (ttec_currency_exchange_rate), keyed by CurrencyCode. Saving a rate for a currency that
    ''' has one moves the replaced rate to the old list (ttec_currency_exchange_rate_old, stamped with the move time).
    ''' </summary>
    Public Class CurrencyExchangeRate
        Inherits BusinessBase

        ''' <summary>
        ''' Keyed by Currency_Code alone, which is also the one column that the archive copy, the
        ''' delete and the insert in Save all match on.
        ''' </summary>
        Public Sub New()
            MyBase.New("ttec_currency_exchange_rate", "Currency_Code")
        End Sub

        Private mstrCurrencyCode As String
        Public Property CurrencyCode() As String
            Get
                Return mstrCurrencyCode
            End Get
            Set(ByVal Value As String)
                mstrCurrencyCode = Value
            End Set
        End Property
        Private mstrCurrencyName As String
        Public Property CurrencyName() As String
            Get
                Return mstrCurrencyName
            End Get
            Set(ByVal Value As String)
                mstrCurrencyName = Value
            End Set
        End Property
        ''' <summary>
        ''' The rate is a Double that starts at 0, and this class stores it without rounding or
        ''' range checks.
        ''' </summary>
        Private mdblExchangeRate As Double
        Public Property ExchangeRate() As Double
            Get
                Return mdblExchangeRate
            End Get
            Set(ByVal Value As Double)
                mdblExchangeRate = Value
            End Set
        End Property
        Private mdteEffectiveDate As Date
        Public Property EffectiveDate() As Date
            Get
                Return mdteEffectiveDate
            End Get
            Set(ByVal Value As Date)
                mdteEffectiveDate = Value
            End Set
        End Property

        Public Overrides Sub Save()
            ' Copies the stored row, if there is one, into the old table with Now as its
            ' Time_Stamp. This has to run before the delete, or there would be nothing left to
            ' copy. For a currency with no current row it copies nothing.
            DBHelper.ExecuteNonQuery("INSERT INTO ttec_currency_exchange_rate_old (Currency_Code, Currency_Name, Exchange_Rate, EffectiveDate, Time_Stamp) " & _
                "SELECT Currency_Code, Currency_Name, Exchange_Rate, EffectiveDate, @p1 FROM ttec_currency_exchange_rate WHERE Currency_Code = @p0", CurrencyCode, Now)
            ' Removing the current row first lets the base Save insert under the same key; for a
            ' new currency it deletes nothing.
            DBHelper.ExecuteNonQuery("DELETE FROM ttec_currency_exchange_rate WHERE Currency_Code = @p0", CurrencyCode)
            ' The base insert then writes this object's values as the new current rate.
            MyBase.Save()
        End Sub
    End Class
End Namespace
