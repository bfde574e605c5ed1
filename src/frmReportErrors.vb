Imports System.IO
Imports CalnoRix.Utilities

''' <summary>
''' Report errors / technical support: lists the errors the program logged and saves them, with the user's description
''' of the problem, as a report file in the system directory for the support team.
''' </summary>
Public Class frmReportErrors
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Read-only grid bound to the error-log DataTable. SaveReport reads its DataSource back, so
    ''' the grid is the only source of the error rows in a report.
    ''' </summary>
    Private dgvErrors As New DataGridView
    Private txtDescription As New TextBox
    Private WithEvents btnSave As New Button
    Private WithEvents btnClose As New Button
    ''' <summary>The text of the last saved report, which frmMain sends to support.</summary>
    Public Report As String = ""

    Public Sub New()
        Text = "iTradeConnect - Report Errors"
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(640, 420)
        Dim lblErrors As New Label
        Dim lblDescription As New Label
        lblErrors.Text = "Errors logged by the program:"
        lblErrors.Location = New Point(12, 8)
        lblErrors.AutoSize = True
        Controls.Add(lblErrors)
        dgvErrors.ReadOnly = True
        dgvErrors.AllowUserToAddRows = False
        dgvErrors.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.DisplayedCells
        dgvErrors.SetBounds(12, 28, 616, 220)
        lblDescription.Text = "Please describe what you were doing when the problem occurred:"
        lblDescription.Location = New Point(12, 256)
        lblDescription.AutoSize = True
        Controls.Add(lblDescription)
        txtDescription.Multiline = True
        txtDescription.ScrollBars = ScrollBars.Vertical
        txtDescription.SetBounds(12, 276, 616, 96)
        btnSave.Text = "Save Report"
        btnSave.SetBounds(452, 382, 95, 26)
        btnClose.Text = "Close"
        btnClose.SetBounds(553, 382, 75, 26)
        ' With DialogResult set on this button, a click closes the dialog with Cancel.
        ' CancelButton below makes Esc do the same. Neither saves anything.
        btnClose.DialogResult = Windows.Forms.DialogResult.Cancel
        Controls.AddRange(New Control() {dgvErrors, txtDescription, btnSave, btnClose})
        CancelButton = btnClose
        Try
            ' Newest errors come first: rows are ordered by Error_ID descending and capped at 100,
            ' so older errors never appear in a report.
            dgvErrors.DataSource = TradEConnectDC.DBHelper.GetDataTable("SELECT Error_DateTime, Error_Type, Error_Message, Error_Source, Stack_Trace " & _
                "FROM ttec_error_log ORDER BY Error_ID DESC LIMIT 100")
        Catch ex As Exception
            ' After a failed read the grid stays unbound, and SaveReport then writes only the
            ' header and description lines.
            CalnoRixExceptionEvent.LogNoPrompt(ex)
        End Try
    End Sub

    ''' <summary>Writes the report file and answers its path.</summary>
    Public Function SaveReport() As String
        ' The file name carries the time to the second. Two saves within one second produce the
        ' same name, and File.WriteAllText replaces the earlier file.
        Dim strFile As String = CalnoRixRegReader.getSystemDirectory & "ErrorReport_" & Now.ToString("yyyyMMddHHmmss") & ".txt"
        Using objWriter As New StringWriter
            objWriter.WriteLine("iTradeConnect " & My.Application.Info.Version.ToString & " - error report of " & Now.ToString("yyyy-MM-dd HH:mm:ss"))
            objWriter.WriteLine("User: " & pstrUserID & "  CR Number: " & pstrCRNumber & "  Host: " & pstrUserLastLoginHostName)
            objWriter.WriteLine("Description: " & txtDescription.Text)
            ' TryCast yields Nothing when the grid was never bound, which skips the error rows.
            Dim dtErrors As DataTable = TryCast(dgvErrors.DataSource, DataTable)
            If dtErrors IsNot Nothing Then
                For Each drError As DataRow In dtErrors.Rows
                    ' Each cell goes through Convert.ToString, which turns DBNull into an empty
                    ' string, and the cells are joined with " | ". A row whose stack trace is null
                    ' therefore ends in "| ".
                    objWriter.WriteLine(String.Join(" | ", Array.ConvertAll(Of Object, String)(drError.ItemArray, AddressOf Convert.ToString)))
                Next
            End If
            ' Report is set before the file is written, so if WriteAllText throws it still holds
            ' the new text although no file was saved.
            Report = objWriter.ToString()
        End Using
        File.WriteAllText(strFile, Report)
        Return strFile
    End Function

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        Try
            Dim strFile As String = SaveReport()
            MessageBox.Show("The report was saved as " & strFile & "." & vbCrLf & "It is sent to our Technical Support Team.", _
                Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' This line runs only after the file was written. Setting DialogResult closes the
            ' modal form with OK.
            DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As Exception
            ' Any failure while building or writing the report is shown to the user, and the
            ' dialog stays open for another try.
            MessageBox.Show("TradeConnect Error: " & ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
