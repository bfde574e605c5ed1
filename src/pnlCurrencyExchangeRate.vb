Imports System.Xml
Imports CalnoRix.Utilities

''' <summary>
''' The current exchange rates (Common Controls, Current Exchange Rate): lists them, and writes them to
''' CurrencyExchangeRate.xml in the database directory for the "Currency" report.
''' </summary>
Public Class pnlCurrencyExchangeRate
    Inherits CalnoRix.Windows.Control.Base.PaneRight

    Private mobjProgressBar As New ProgressBar
    Private mbolCurrencyExchangeRateState As Boolean

    Public WriteOnly Property MainProgressBar() As ProgressBar
        Set(ByVal Value As ProgressBar)
            mobjProgressBar = Value
        End Set
    End Property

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
        btnAdd.Enabled = False
        btnEdit.Enabled = False
        btnDelete.Enabled = False
        btnDuplicate.Enabled = False
        btnFilters.Enabled = False
        PaneCaption1.Caption = "Maintenance - Current Exchange Rate"
        PaneCaption2.Caption = "Current Exchange Rate"
        strPanelTitle = "Current - Currency Exchange Rate"
        TradEConnectUC.CurrencyExchangeRateMgr.GetInstanceRefresh()
    End Sub

    ''' <summary>Lists the current rates; bolRefresh reloads them from the database first.</summary>
    Public Sub LoadList(Optional ByVal bolRefresh As Boolean = False)
        Try
            If bolRefresh Then TradEConnectUC.CurrencyExchangeRateMgr.GetInstanceRefresh()
            Dim objMgr As TradEConnectUC.CurrencyExchangeRateMgr = TradEConnectUC.CurrencyExchangeRateMgr.GetInstance()
            mobjProgressBar.Visible = True
            mobjProgressBar.Value = 0
            mobjProgressBar.Step = 1
            mobjProgressBar.Maximum = objMgr.Count
            If lvList.Columns.Count = 0 Then
                lvList.Columns.Add("Currency Code", 100)
                lvList.Columns.Add("Currency Name", 250)
                lvList.Columns.Add("Exchange Rate", 120)
                lvList.Columns.Add("Effective Date", 150)
            End If
            lvList.Items.Clear()
            For Each objEntry As DictionaryEntry In objMgr
                Dim objRate As TradEConnectUC.CurrencyExchangeRate = CType(objEntry.Value, TradEConnectUC.CurrencyExchangeRate)
                Dim lviRate As New ListViewItem(New String() {objRate.CurrencyCode, objRate.CurrencyName, objRate.ExchangeRate.ToString(), _
                    If(objRate.EffectiveDate <= CalnoRixConstant.MinDate, " ", objRate.EffectiveDate.ToString())})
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

    ''' <summary>Writes the listed rates to CurrencyExchangeRate.xml for the "Currency" report.</summary>
    Public Sub LoadXML()
        WriteCurrencyXML(lvList, CalnoRixRegReader.getDatabaseDirectory() & "CurrencyExchangeRate.xml")
    End Sub

    ''' <summary>One CurrencyExchangeRate element a row, one child element a column (named by the header without spaces).</summary>
    Friend Shared Sub WriteCurrencyXML(ByVal lvRates As ListView, ByVal strFile As String)
        Using xmlWriter As XmlWriter = XmlWriter.Create(strFile, New XmlWriterSettings With {.Indent = True})
            xmlWriter.WriteStartElement("CurrencyExchangeRates")
            For Each lviRate As ListViewItem In lvRates.Items
                xmlWriter.WriteStartElement("CurrencyExchangeRate")
                For intColumn As Integer = 0 To lvRates.Columns.Count - 1
                    xmlWriter.WriteElementString(lvRates.Columns(intColumn).Text.Replace(" ", ""), lviRate.SubItems(intColumn).Text.Trim())
                Next
                xmlWriter.WriteEndElement()
            Next
            xmlWriter.WriteEndElement()
        End Using
    End Sub
End Class
