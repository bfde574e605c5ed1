Imports CalnoRix.Utilities

''' <summary>
''' The current exchange rates (Common Controls, Current Exchange Rate): lists them, and writes them to
''' CurrencyExchangeRate.xml in the database directory for the "Currency" report.
''' </summary>
Public Class pnlCurrencyExchangeRate
    Inherits pnlExchangeRateBase

    Private mbolCurrencyExchangeRateState As Boolean

    Public Property CurrencyExchangeRateState() As Boolean
        Get
            Return mbolCurrencyExchangeRateState
        End Get
        Set(ByVal Value As Boolean)
            mbolCurrencyExchangeRateState = Value
        End Set
    End Property

    ''' <summary>Sets the captions and passes back the title the toolbar Print goes by.</summary>
    Public Sub LoadTitle(ByRef strPanelTitle As String)
        SetTitle("Current", strPanelTitle)
        TradEConnectUC.CurrencyExchangeRateMgr.GetInstanceRefresh()
    End Sub

    ''' <summary>Lists the current rates; bolRefresh reloads them from the database first.</summary>
    Public Sub LoadList(Optional ByVal bolRefresh As Boolean = False)
        Try
            If bolRefresh Then TradEConnectUC.CurrencyExchangeRateMgr.GetInstanceRefresh()
            Dim objMgr As TradEConnectUC.CurrencyExchangeRateMgr = TradEConnectUC.CurrencyExchangeRateMgr.GetInstance()
            StartList(objMgr.Count)
            For Each objEntry As DictionaryEntry In objMgr
                Dim objRate As TradEConnectUC.CurrencyExchangeRate = CType(objEntry.Value, TradEConnectUC.CurrencyExchangeRate)
                Dim strEffectiveDate As String = objRate.EffectiveDate.ToString()
                If objRate.EffectiveDate <= CalnoRixConstant.MinDate Then
                    strEffectiveDate = " "
                End If
                Dim lviRate As New ListViewItem(New String() {objRate.CurrencyCode, objRate.CurrencyName, objRate.ExchangeRate.ToString(), strEffectiveDate})
                lviRate.Tag = objRate.CurrencyCode
                lvList.Items.Add(lviRate)
                mobjProgressBar.PerformStep()
            Next
            lvList_ColumnClick(lvList, New ColumnClickEventArgs(0))
            PaneCaption2.Caption = "Current Exchange Rate | Total Record Found : " & objMgr.Count
        Catch objException As Exception
            MessageBox.Show("TradEConnect Error: " & objException.Message & ". Error has been logged", "Current Exchange Rate")
            TradEConnectDC.ErrorDatabase.LogException(objException)
        Finally
            mobjProgressBar.Visible = False
        End Try
    End Sub
End Class
