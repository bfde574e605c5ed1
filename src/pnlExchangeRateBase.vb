Imports System.Xml
Imports CalnoRix.Utilities

''' <summary>
''' What the current and the old exchange-rate panels share: the main progress bar, the captions with the edit buttons
''' off, the rate columns, and CurrencyExchangeRate.xml in the database directory for the "Currency" report.
''' </summary>
Public Class pnlExchangeRateBase
    Inherits CalnoRix.Windows.Control.Base.PaneRight

    Protected mobjProgressBar As New ProgressBar

    Public WriteOnly Property MainProgressBar() As ProgressBar
        Set(ByVal Value As ProgressBar)
            mobjProgressBar = Value
        End Set
    End Property

    ''' <summary>Sets the captions of strKind ("Current", "Old") and passes back the title the toolbar Print goes by.</summary>
    Protected Sub SetTitle(ByVal strKind As String, ByRef strPanelTitle As String)
        btnAdd.Enabled = False
        btnEdit.Enabled = False
        btnDelete.Enabled = False
        btnDuplicate.Enabled = False
        btnFilters.Enabled = False
        PaneCaption1.Caption = "Maintenance - " & strKind & " Exchange Rate"
        PaneCaption2.Caption = strKind & " Exchange Rate"
        strPanelTitle = strKind & " - Currency Exchange Rate"
    End Sub

    ''' <summary>Shows the progress bar for intCount rows and empties the list, adding the rate columns (then strMoreColumns) once.</summary>
    Protected Sub StartList(ByVal intCount As Integer, ByVal ParamArray strMoreColumns() As String)
        mobjProgressBar.Visible = True
        mobjProgressBar.Value = 0
        mobjProgressBar.Step = 1
        mobjProgressBar.Maximum = intCount
        If lvList.Columns.Count = 0 Then
            lvList.Columns.Add("Currency Code", 100)
            lvList.Columns.Add("Currency Name", 250)
            lvList.Columns.Add("Exchange Rate", 120)
            lvList.Columns.Add("Effective Date", 150)
            For Each strColumn As String In strMoreColumns
                lvList.Columns.Add(strColumn, 150)
            Next
        End If
        lvList.Items.Clear()
    End Sub

    ''' <summary>Writes the listed rates to CurrencyExchangeRate.xml: one CurrencyExchangeRate element a row, one child element a column (named by the header without spaces).</summary>
    Public Sub LoadXML()
        Dim xmlSettings As New XmlWriterSettings
        xmlSettings.Indent = True
        Using xmlWriter As XmlWriter = XmlWriter.Create(CalnoRixRegReader.getDatabaseDirectory() & "CurrencyExchangeRate.xml", xmlSettings)
            xmlWriter.WriteStartElement("CurrencyExchangeRates")
            For Each lviRate As ListViewItem In lvList.Items
                xmlWriter.WriteStartElement("CurrencyExchangeRate")
                For intColumn As Integer = 0 To lvList.Columns.Count - 1
                    xmlWriter.WriteElementString(lvList.Columns(intColumn).Text.Replace(" ", ""), lviRate.SubItems(intColumn).Text.Trim())
                Next
                xmlWriter.WriteEndElement()
            Next
            xmlWriter.WriteEndElement()
        End Using
    End Sub
End Class
