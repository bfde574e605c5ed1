Imports CalnoRix.Utilities

''' <summary>
''' The exchange rates replaced in the current list (Common Controls, Old Exchange Rate): lists them, writes them for
''' the "Currency" report, and deletes those in the old list more than 30 days (Tools, Delete Old ExchangeRates).
''' </summary>
Public Class pnlOldCurrencyExchangeRate
    Inherits pnlExchangeRateBase

    Private mbolCurrencyOldExchangeRateState As Boolean

    Public Property CurrencyOldExchangeRateState() As Boolean
        Get
            Return mbolCurrencyOldExchangeRateState
        End Get
        Set(ByVal Value As Boolean)
            mbolCurrencyOldExchangeRateState = Value
        End Set
    End Property

    Public Sub LoadTitle(ByRef strPanelTitle As String)
        SetTitle("Old", strPanelTitle)
    End Sub

    Public Sub LoadList()
        Try
            Dim dtRates As DataTable = TradEConnectDC.DBHelper.GetDataTable("SELECT Currency_Code, Currency_Name, Exchange_Rate, EffectiveDate, Time_Stamp " & _
                "FROM ttec_currency_exchange_rate_old ORDER BY Currency_Code, Time_Stamp DESC")
            StartList(dtRates.Rows.Count, "Replaced On")
            For Each drRate As DataRow In dtRates.Rows
                Dim lviRate As New ListViewItem(Convert.ToString(drRate("Currency_Code")).Trim())
                lviRate.SubItems.Add(Convert.ToString(drRate("Currency_Name")))
                lviRate.SubItems.Add(Convert.ToString(drRate("Exchange_Rate")))
                If IsDBNull(drRate("EffectiveDate")) OrElse CDate(drRate("EffectiveDate")) <= CalnoRixConstant.MinDate Then
                    lviRate.SubItems.Add(" ")
                Else
                    lviRate.SubItems.Add(Convert.ToString(drRate("EffectiveDate")))
                End If
                lviRate.SubItems.Add(Convert.ToString(drRate("Time_Stamp")))
                lvList.Items.Add(lviRate)
                mobjProgressBar.PerformStep()
            Next
            PaneCaption2.Caption = "Old Exchange Rate | Total Record Found : " & dtRates.Rows.Count
        Catch objException As Exception
            MessageBox.Show("TradEConnect Error: " & objException.Message & ". Error has been logged", "Old Exchange Rate")
            TradEConnectDC.ErrorDatabase.LogException(objException)
        Finally
            mobjProgressBar.Visible = False
        End Try
    End Sub

    ''' <summary>Deletes the rates that have been in the old list more than 30 days; returns how many.</summary>
    Public Function DeleteOldExchangeRates() As Integer
        Return TradEConnectDC.DBHelper.ExecuteNonQuery("DELETE FROM ttec_currency_exchange_rate_old WHERE Time_Stamp < @p0", Now.AddDays(-30))
    End Function
End Class
