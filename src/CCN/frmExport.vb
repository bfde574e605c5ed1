Imports System.IO
Imports System.Text
Imports CalnoRix.Utilities
Imports TradEConnectDC

Namespace Global.CCN

    ''' <summary>
    ''' CCN Exporter: writes a chosen master code table to a comma-separated file for the CR number and user shown.
    ''' </summary>
    Public Class frmExport
        Inherits System.Windows.Forms.Form

        Public Property DisplayCRNumber As String
        Public Property DisplayUserID As String

        Private WithEvents cboCodeTable As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(110, 40), .Width = 300}
        Private WithEvents txtFileName As New TextBox With {.Location = New Point(110, 72), .Width = 270}
        Private WithEvents btnBrowse As New Button With {.Text = "...", .Location = New Point(385, 70), .Width = 25}
        Private WithEvents btnExport As New Button With {.Text = "&Export", .Location = New Point(254, 110)}
        Private WithEvents btnClose As New Button With {.Text = "&Close", .Location = New Point(335, 110), .DialogResult = DialogResult.Cancel}
        Private lblUser As New Label With {.Location = New Point(12, 12), .AutoSize = True}
        Private lblStatus As New Label With {.Location = New Point(12, 145), .AutoSize = True}

        ' The master code tables, by caption.
        Private Shared ReadOnly mstrCodeTables(,) As String = {
            {"Country Code", "ttec_country_code"},
            {"International Port Code", "ttec_international_port_code"},
            {"Harmonise System Code", "ttec_harmonise_system_code"},
            {"CASC Product Code", "ttec_casc_product_code_link_hs"},
            {"Customs Procedure Code", "ttec_customs_procedure_code_link_hs"},
            {"Singapore Place Code", "ttec_singapore_place_code"}}

        Public Sub New()
            Me.Text = "CCN Exporter"
            Me.ClientSize = New Size(425, 170)
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.StartPosition = FormStartPosition.CenterParent
            Me.CancelButton = btnClose
            Me.Controls.AddRange(New Control() {lblUser, New Label With {.Text = "Code Table", .Location = New Point(12, 43), .AutoSize = True},
                cboCodeTable, New Label With {.Text = "Export To", .Location = New Point(12, 75), .AutoSize = True},
                txtFileName, btnBrowse, btnExport, btnClose, lblStatus})
        End Sub

        Public Sub Bind_Controls()
            lblUser.Text = "CR Number : " & DisplayCRNumber & "     User ID : " & DisplayUserID
            cboCodeTable.Items.Clear()
            For intRow As Integer = 0 To mstrCodeTables.GetUpperBound(0)
                cboCodeTable.Items.Add(mstrCodeTables(intRow, 0))
            Next
            cboCodeTable.SelectedIndex = 0
        End Sub

        Private Sub cboCodeTable_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboCodeTable.SelectedIndexChanged
            txtFileName.Text = CalnoRixRegReader.getSystemDirectory() & mstrCodeTables(cboCodeTable.SelectedIndex, 1) & ".csv"
        End Sub

        Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBrowse.Click
            Using dlgSave As New SaveFileDialog With {.Filter = "CSV files (*.csv)|*.csv", .FileName = txtFileName.Text}
                If dlgSave.ShowDialog(Me) = DialogResult.OK Then txtFileName.Text = dlgSave.FileName
            End Using
        End Sub

        Private Sub btnExport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnExport.Click
            Try
                Me.Cursor = Cursors.WaitCursor
                Dim intRows As Integer = ExportCodeTable(mstrCodeTables(cboCodeTable.SelectedIndex, 1), txtFileName.Text)
                lblStatus.Text = intRows & " record(s) exported to " & txtFileName.Text
            Catch ex As Exception
                ErrorDatabase.LogException(ex)
                MessageBox.Show("Export failed: " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                Me.Cursor = Cursors.Default
            End Try
        End Sub

        ''' <summary>Writes every row of the table, under a header line of its column names; returns the row count.</summary>
        Public Function ExportCodeTable(ByVal strTable As String, ByVal strFileName As String) As Integer
            Dim dtCodes As DataTable = DBHelper.GetDataTable("SELECT * FROM " & strTable)
            Dim sbText As New StringBuilder
            Dim strFields As New List(Of String)
            For Each objColumn As DataColumn In dtCodes.Columns
                strFields.Add(CsvField(objColumn.ColumnName))
            Next
            sbText.AppendLine(String.Join(",", strFields))
            For Each objRow As DataRow In dtCodes.Rows
                strFields.Clear()
                For Each objValue As Object In objRow.ItemArray
                    strFields.Add(CsvField(If(TypeOf objValue Is Date, CDate(objValue).ToString("yyyy-MM-dd HH:mm:ss"), objValue.ToString)))
                Next
                sbText.AppendLine(String.Join(",", strFields))
            Next
            Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(strFileName)))
            File.WriteAllText(strFileName, sbText.ToString)
            Dim objAudit As New CalnoRix.Reports.Reports
            objAudit.Write_Audit_Trail(DisplayCRNumber, DisplayUserID, "CCN", "Exported " & strTable & " (" & dtCodes.Rows.Count & ") to " & strFileName)
            Return dtCodes.Rows.Count
        End Function

        Private Shared Function CsvField(ByVal strValue As String) As String
            If strValue.IndexOfAny(New Char() {","c, """"c, ControlChars.Cr, ControlChars.Lf}) < 0 Then Return strValue
            Return """" & strValue.Replace("""", """""") & """"
        End Function

    End Class

End Namespace
