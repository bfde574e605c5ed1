Imports System.Net
Imports System.Text.RegularExpressions
Imports CalnoRix.Utilities

' frmMain's online services: Update MAS Exchange Rate, and the version order of the live-update checks and the quoting
' of the version the updater is started with.
Partial Public Class frmMain

    ''' <summary>
    ''' Reads the MAS exchange-rate page (TradEConnect_SGExRate) and saves each rate on it as the current rate of its
    ''' currency (the replaced rate moves to the old list), then refreshes the exchange-rate panels.
    ''' </summary>
    Private Sub tsmItemUpdateExchangeRate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsmItemUpdateExchangeRate.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            mbolRateCompleted = False
            Dim objWebClient As New WebClient
            Dim intRates As Integer = UpdateExchangeRates(objWebClient.DownloadString(CalnoRixRegReader.getUsefulLink("TradEConnect_SGExRate")))
            mbolRateCompleted = True
            Dim objReports As New CalnoRix.Reports.Reports
            objReports.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "Update MAS Exchange Rate", "Updated " & intRates & " exchange rate(s)")
            RefreshCodeMaintenance()
            Me.Cursor = Cursors.Default
            MessageBox.Show(intRates & " exchange rate(s) updated.", "Update MAS Exchange Rate", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            TradEConnectDC.ErrorDatabase.LogException(ex)
            MessageBox.Show("Unable to update the exchange rates: " & ex.Message, "Update MAS Exchange Rate", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Saves every table row of the page that reads currency code, [name, [unit,]] rate in S$, as the rate of one unit
    ''' effective today; returns how many were saved.
    ''' </summary>
    Private Function UpdateExchangeRates(ByVal strPage As String) As Integer
        Dim intRates As Integer = 0
        For Each objRow As Match In Regex.Matches(strPage, "<tr[^>]*>(.*?)</tr>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            Dim strCells As New List(Of String)
            For Each objCell As Match In Regex.Matches(objRow.Groups(1).Value, "<td[^>]*>(.*?)</td>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                strCells.Add(WebUtility.HtmlDecode(Regex.Replace(objCell.Groups(1).Value, "<[^>]*>", "")).Trim)
            Next
            Dim dblRate, dblUnit As Double
            If strCells.Count < 2 OrElse Not Regex.IsMatch(strCells(0), "^[A-Z]{3}$") _
                OrElse Not Double.TryParse(strCells(strCells.Count - 1), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, dblRate) Then Continue For
            If strCells.Count < 4 OrElse Not Double.TryParse(strCells(strCells.Count - 2), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, dblUnit) OrElse dblUnit = 0 Then dblUnit = 1
            Dim objRate As New TradEConnectUC.CurrencyExchangeRate
            objRate.CurrencyCode = strCells(0)
            objRate.ExchangeRate = dblRate / dblUnit
            If strCells.Count > 2 Then
                objRate.CurrencyName = strCells(1)
            Else
                objRate.CurrencyName = ""
            End If
            objRate.EffectiveDate = Now.Date
            objRate.Save()
            intRates += 1
        Next
        Return intRates
    End Function

    ''' <summary>
    ''' True when strNewest is a later version than strCurrent, comparing the dot-separated parts as numbers
    ''' ("4.10" is later than "4.9"); a part that is not a number compares as text.
    ''' </summary>
    Private Shared Function IsNewerVersion(ByVal strCurrent As String, ByVal strNewest As String) As Boolean
        Dim strCurrentParts() As String = strCurrent.Trim.Split("."c)
        Dim strNewestParts() As String = strNewest.Trim.Split("."c)
        For intPart As Integer = 0 To Math.Max(strCurrentParts.Length, strNewestParts.Length) - 1
            Dim strOld As String = "0"
            Dim strNew As String = "0"
            If intPart < strCurrentParts.Length Then
                strOld = strCurrentParts(intPart)
            End If
            If intPart < strNewestParts.Length Then
                strNew = strNewestParts(intPart)
            End If
            Dim lngOld, lngNew As Long
            If Long.TryParse(strOld, lngOld) AndAlso Long.TryParse(strNew, lngNew) Then
                If lngOld <> lngNew Then Return lngOld < lngNew
            ElseIf strOld <> strNew Then
                Return String.CompareOrdinal(strOld, strNew) < 0
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' The value as one quoted argument of a command line: its quotes, and the backslashes before a quote or at its end,
    ''' are escaped, so the started program gets the value whole as one argument.
    ''' </summary>
    Private Shared Function QuotedArgument(ByVal strValue As String) As String
        Return """" & Regex.Replace(Regex.Replace(strValue, "(\\*)""", "$1$1\"""), "(\\+)$", "$1$1") & """"
    End Function

End Class
