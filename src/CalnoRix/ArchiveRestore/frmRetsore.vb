Imports System.IO
Imports CalnoRix.Utilities
Imports TradEConnectDC

Namespace Global.CalnoRix.ArchiveRestore

    ''' <summary>
    ''' Restore: brings the declarations of an archive file written by frmArchive back into their ttec_ted_*
    ''' tables. A declaration still (or again) in the database is left as it is; a file that is not an
    ''' archive is refused.
    ''' </summary>
    Public Class frmRetsore
        Inherits Form

        Private mstrCRNumber As String
        Private mstrUserID As String
        Private WithEvents txtArchiveFile As New TextBox
        Private WithEvents btnBrowse As New Button
        Private WithEvents btnRestore As New Button
        Private WithEvents btnClose As New Button

        Public WriteOnly Property DisplayCRNumber() As String
            Set(ByVal Value As String)
                mstrCRNumber = Value
            End Set
        End Property

        Public WriteOnly Property DisplayUserID() As String
            Set(ByVal Value As String)
                mstrUserID = Value
            End Set
        End Property

        Public Sub New()
            Dim objCaption As New CalnoRix.Windows.Control.Base.PaneCaption
            Dim lblFile As New Label
            objCaption.Caption = "Restore Declarations"
            objCaption.Dock = DockStyle.Top
            Text = "Restore"
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False
            MinimizeBox = False
            StartPosition = FormStartPosition.CenterParent
            ClientSize = New Size(470, 115)
            lblFile.Text = "Archive file:"
            lblFile.SetBounds(10, 38, 80, 20)
            txtArchiveFile.ReadOnly = True
            txtArchiveFile.SetBounds(95, 35, 330, 20)
            btnBrowse.Text = "..."
            btnBrowse.SetBounds(435, 33, 28, 23)
            btnRestore.Text = "&Restore"
            btnRestore.Enabled = False
            btnRestore.SetBounds(300, 80, 75, 25)
            btnClose.Text = "&Close"
            btnClose.SetBounds(385, 80, 75, 25)
            Controls.AddRange(New Control() {objCaption, lblFile, txtArchiveFile, btnBrowse, btnRestore, btnClose})
            CancelButton = btnClose
        End Sub

        Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBrowse.Click
            Using dlgFile As New OpenFileDialog
                dlgFile.Filter = "Archive files (*.xml)|*.xml|All files (*.*)|*.*"
                If dlgFile.ShowDialog(Me) = DialogResult.OK Then txtArchiveFile.Text = dlgFile.FileName
            End Using
        End Sub

        Private Sub txtArchiveFile_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtArchiveFile.TextChanged
            btnRestore.Enabled = txtArchiveFile.Text.Length > 0
        End Sub

        Private Sub btnRestore_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRestore.Click
            Try
                Cursor = Cursors.WaitCursor
                Dim intCount As Integer = RestoreArchive(txtArchiveFile.Text)
                Cursor = Cursors.Default
                MessageBox.Show(intCount & " declaration(s) restored from " & txtArchiveFile.Text & ".", "Restore", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
                Cursor = Cursors.Default
                MessageBox.Show("Restore Error: " & ex.Message, "Restore", MessageBoxButtons.OK, MessageBoxIcon.Error)
                If Not TypeOf ex Is CalnoRixException Then ErrorDatabase.LogException(ex)
            End Try
        End Sub

        Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click
            Close()
        End Sub

        ''' <summary>Inserts the rows of the archive's declarations not in the database, in one transaction; returns their number.</summary>
        Public Function RestoreArchive(ByVal strArchiveFile As String) As Integer
            Dim dsArchive As New DataSet
            Dim lstTables As List(Of String) = frmArchive.DeclarationTables()
            Dim objSkip As New Dictionary(Of String, Boolean)
            Try
                dsArchive.ReadXml(strArchiveFile, XmlReadMode.ReadSchema)
            Catch ex As Exception
                dsArchive = New DataSet
            End Try
            If dsArchive.DataSetName <> frmArchive.ARCHIVENAME OrElse Not dsArchive.Tables.Contains(frmArchive.MESSAGETABLE) Then
                Throw New CalnoRixException("The file " & Path.GetFileName(strArchiveFile) & " is not an archive of declarations.")
            End If
            For Each dtRows As DataTable In dsArchive.Tables
                If Not lstTables.Contains(dtRows.TableName) Then Throw New CalnoRixException("The archive holds the unknown table " & dtRows.TableName & ".")
            Next

            Using objConn As IDbConnection = DBHelper.OpenConnection(), objTrans As IDbTransaction = objConn.BeginTransaction()
                ' A declaration whose message record is in the database already is skipped.
                For Each drMessage As DataRow In dsArchive.Tables(frmArchive.MESSAGETABLE).Rows
                    Dim strKey As String = drMessage("Job_Number") & "|" & drMessage("CR_Number") & "|" & drMessage("User_ID")
                    If Not objSkip.ContainsKey(strKey) Then
                        objSkip(strKey) = CInt(DBHelper.NewCommand(objConn, objTrans, "SELECT COUNT(*) FROM " & frmArchive.MESSAGETABLE & _
                            " WHERE Job_Number = @p0 AND CR_Number = @p1 AND User_ID = @p2", drMessage("Job_Number"), drMessage("CR_Number"), _
                            drMessage("User_ID")).ExecuteScalar()) > 0
                    End If
                Next
                For Each dtRows As DataTable In dsArchive.Tables
                    Dim lstColumns As New List(Of String)
                    Using objReader As IDataReader = DBHelper.NewCommand(objConn, objTrans, "SELECT * FROM " & dtRows.TableName & " WHERE 1 = 0").ExecuteReader()
                        For intIndex As Integer = 0 To objReader.FieldCount - 1
                            If dtRows.Columns.Contains(objReader.GetName(intIndex)) Then lstColumns.Add(objReader.GetName(intIndex))
                        Next
                    End Using
                    Dim lstParams As New List(Of String)
                    For intIndex As Integer = 0 To lstColumns.Count - 1
                        lstParams.Add("@p" & intIndex)
                    Next
                    Dim strSQL As String = "INSERT INTO " & dtRows.TableName & " (" & String.Join(", ", lstColumns) & ") VALUES (" & String.Join(", ", lstParams) & ")"
                    For Each drRow As DataRow In dtRows.Rows
                        Dim strKey As String = drRow("Job_Number") & "|" & ColumnValue(drRow, "CR_Number") & "|" & ColumnValue(drRow, "User_ID")
                        If objSkip.ContainsKey(strKey) AndAlso Not objSkip(strKey) Then
                            Dim lstValues As New List(Of Object)
                            For Each strColumn As String In lstColumns
                                lstValues.Add(drRow(strColumn))
                            Next
                            DBHelper.NewCommand(objConn, objTrans, strSQL, lstValues.ToArray()).ExecuteNonQuery()
                        End If
                    Next
                Next
                objTrans.Commit()
            End Using

            Dim intCount As Integer = 0
            For Each bolSkip As Boolean In objSkip.Values
                If Not bolSkip Then intCount += 1
            Next
            Call New CalnoRix.Reports.Reports().Write_Audit_Trail(mstrCRNumber, mstrUserID, "Restore", _
                "Restored " & intCount & " declaration(s) from " & strArchiveFile)
            Return intCount
        End Function

        Private Shared Function ColumnValue(ByVal drRow As DataRow, ByVal strColumn As String) As Object
            If drRow.Table.Columns.Contains(strColumn) Then Return drRow(strColumn)
            Return ""
        End Function
    End Class
End Namespace
