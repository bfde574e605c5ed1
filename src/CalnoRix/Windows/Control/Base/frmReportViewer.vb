Imports System.Drawing.Printing
Imports System.Xml
Imports CalnoRix.Utilities

Namespace Global.CalnoRix.Windows.Control.Base

    ''' <summary>
    ''' Shows a report of the XML a panel wrote in the database directory: "Party" and "PartyUEN" the PartyTrader
    ''' records of PartyTrader.xml, "Currency" the CurrencyExchangeRate records of CurrencyExchangeRate.xml, "Permit" the
    ''' in-tray's chosen permit of Permit.xml; one row a record, one column an element. Print sends the rows to a printer
    ''' through the print preview.
    ''' </summary>
    Public Class frmReportViewer
        Inherits Form

        Private mstrReportName As String
        ''' <summary>
        ''' Built while loading: one column per element name met, one row per record.
        ''' </summary>
        Private mdtReport As New DataTable
        ''' <summary>
        ''' Next record to print. It is kept between PrintPage calls, which is how printing moves on
        ''' from page to page.
        ''' </summary>
        Private mintPrintRow As Integer
        Private WithEvents dgvReport As New DataGridView
        Private WithEvents btnPrint As New Button
        Private WithEvents pdReport As New PrintDocument

        Public Sub New(ByVal strReportName As String, ByVal bolShowGroupTree As Boolean)
            Dim pnlButtons As New FlowLayoutPanel
            mstrReportName = strReportName
            ' "Party" and any name not listed fall to Case Else and show the PartyTrader records.
            Select Case strReportName
                Case "Currency"
                    Text = "Currency Exchange Rate"
                    ' The file is read before the grid is set up. A missing or unreadable file
                    ' throws out of the constructor, so no form is shown.
                    LoadReport("CurrencyExchangeRate.xml", "CurrencyExchangeRate")
                Case "Permit"
                    Text = "Permit"
                    LoadReport("Permit.xml", "Permit")
                Case "PartyUEN"
                    Text = "UEN Party/Trader Profile"
                    LoadReport("PartyTrader.xml", "PartyTrader")
                Case Else
                    Text = "Party/Trader Profile"
                    LoadReport("PartyTrader.xml", "PartyTrader")
            End Select
            Size = New Size(900, 600)
            StartPosition = FormStartPosition.CenterParent
            dgvReport.Dock = DockStyle.Fill
            dgvReport.ReadOnly = True
            dgvReport.AllowUserToAddRows = False
            ' Binding happens after LoadReport, so the grid shows every column and row the file
            ' gave.
            dgvReport.DataSource = mdtReport
            pnlButtons.Dock = DockStyle.Top
            pnlButtons.Height = 32
            btnPrint.Text = "&Print..."
            pnlButtons.Controls.Add(btnPrint)
            ' The grid (Fill) is added before the button row (Top). The button row is docked
            ' first, and the grid fills the space below it.
            Controls.Add(dgvReport)
            Controls.Add(pnlButtons)
        End Sub

        Private Sub LoadReport(ByVal strFile As String, ByVal strRecord As String)
            Dim xmlReport As New XmlDocument
            xmlReport.Load(CalnoRixRegReader.getDatabaseDirectory() & strFile)
            ' // finds the record elements at any depth, and local-name() matches them whatever
            ' namespace prefix the file uses.
            For Each xmlRecord As XmlNode In xmlReport.SelectNodes("//*[local-name()='" & strRecord & "']")
                Dim drRow As DataRow = mdtReport.NewRow()
                For Each xmlField As XmlNode In xmlRecord.ChildNodes
                    ' Text, white space and comment nodes between fields are skipped, so only
                    ' elements become columns.
                    If xmlField.NodeType <> XmlNodeType.Element Then Continue For
                    ' A column is added the first time its element name is met. Rows added before
                    ' that show an empty cell in the new column. A record that repeats an element
                    ' keeps the value of the last one.
                    If Not mdtReport.Columns.Contains(xmlField.LocalName) Then mdtReport.Columns.Add(xmlField.LocalName)
                    drRow(xmlField.LocalName) = xmlField.InnerText
                Next
                mdtReport.Rows.Add(drRow)
            Next
        End Sub

        Private Sub btnPrint_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPrint.Click
            ' Reset so each preview starts at the first record, even after an earlier print run
            ' stopped part-way.
            mintPrintRow = 0
            Using dlgPreview As New PrintPreviewDialog
                dlgPreview.Document = pdReport
                dlgPreview.ShowDialog(Me)
            End Using
        End Sub

        ''' <summary>Prints the title, then each record as "column: value" lines, as many records a page as fit.</summary>
        Private Sub pdReport_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs) Handles pdReport.PrintPage
            Dim sngY As Single = e.MarginBounds.Top
            ' One line's height in the form's font, used for every step down the page.
            Dim sngLine As Single = Font.GetHeight(e.Graphics)
            e.Graphics.DrawString(Text, New Font(Font, FontStyle.Bold), Brushes.Black, e.MarginBounds.Left, sngY)
            ' The title takes one line, followed by one blank line.
            sngY += sngLine * 2
            ' A record is printed only if all its column lines and one blank line fit above the
            ' bottom margin. With a line height of 15 and 4 columns, 75 units of room are needed,
            ' so records are never split across pages.
            While mintPrintRow < mdtReport.Rows.Count AndAlso sngY + sngLine * (mdtReport.Columns.Count + 1) <= e.MarginBounds.Bottom
                For Each dcColumn As DataColumn In mdtReport.Columns
                    e.Graphics.DrawString(dcColumn.ColumnName & ": " & Convert.ToString(mdtReport.Rows(mintPrintRow)(dcColumn)), Font, Brushes.Black, e.MarginBounds.Left, sngY)
                    sngY += sngLine
                Next
                sngY += sngLine
                mintPrintRow += 1
            End While
            ' More pages are asked for while records remain, and the next page continues from
            ' mintPrintRow.
            e.HasMorePages = mintPrintRow < mdtReport.Rows.Count
            ' After the last page the counter goes back to 0. Printing from the preview renders
            ' the document again, and it must start at the first record.
            If Not e.HasMorePages Then mintPrintRow = 0
        End Sub
    End Class
End Namespace
