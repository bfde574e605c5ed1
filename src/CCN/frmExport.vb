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

        Private mstrDisplayCRNumber As String
        Public Property DisplayCRNumber() As String
            Get
                Return mstrDisplayCRNumber
            End Get
            Set(ByVal Value As String)
                mstrDisplayCRNumber = Value
            End Set
        End Property
        Private mstrDisplayUserID As String
        Public Property DisplayUserID() As String
            Get
                Return mstrDisplayUserID
            End Get
            Set(ByVal Value As String)
                mstrDisplayUserID = Value
            End Set
        End Property

        Private WithEvents cboCodeTable As New ComboBox
        Private WithEvents txtFileName As New TextBox
        Private WithEvents btnBrowse As New Button
        Private WithEvents btnExport As New Button
        Private WithEvents btnClose As New Button
        Private lblUser As New Label
        Private lblStatus As New Label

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
            cboCodeTable.DropDownStyle = ComboBoxStyle.DropDownList
            cboCodeTable.Location = New Point(110, 40)
            cboCodeTable.Width = 300
            txtFileName.Location = New Point(110, 72)
            txtFileName.Width = 270
            btnBrowse.Text = "..."
            btnBrowse.Location = New Point(385, 70)
            btnBrowse.Width = 25
            btnExport.Text = "&Export"
            btnExport.Location = New Point(254, 110)
            btnClose.Text = "&Close"
            btnClose.Location = New Point(335, 110)
            btnClose.DialogResult = DialogResult.Cancel
            lblUser.Location = New Point(12, 12)
            lblUser.AutoSize = True
            lblStatus.Location = New Point(12, 145)
            lblStatus.AutoSize = True
            Me.Controls.AddRange(New Control() {lblUser, NewLabel("Code Table", 43), cboCodeTable, NewLabel("Export To", 75),
                txtFileName, btnBrowse, btnExport, btnClose, lblStatus})
        End Sub

        Private Shared Function NewLabel(ByVal strText As String, ByVal intTop As Integer) As Label
            Dim lblNew As New Label
            lblNew.Text = strText
            lblNew.Location = New Point(12, intTop)
            lblNew.AutoSize = True
            Return lblNew
        End Function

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
            Using dlgSave As New SaveFileDialog
                dlgSave.Filter = "CSV files (*.csv)|*.csv"
                dlgSave.FileName = txtFileName.Text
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
                    If TypeOf objValue Is Date Then
                        strFields.Add(CsvField(CDate(objValue).ToString("yyyy-MM-dd HH:mm:ss")))
                    Else
                        strFields.Add(CsvField(objValue.ToString))
                    End If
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
