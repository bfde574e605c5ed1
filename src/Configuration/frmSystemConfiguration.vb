Namespace Global.Configuration

    ''' <summary>
    ''' The administrator's company configuration: company CR number, names, communication directory and GST rate.
    ''' OK saves it (a new company, in place of the first run's blank row) or updates it; CompanyRegistrationNumber is the
    ''' CR number it ends with.
    ''' </summary>
    Public Class frmSystemConfiguration
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' The configuration object is read in New and written back on OK. The caller keeps this
        ''' same instance, so it sees the new values once the dialog closes.
        ''' </summary>
        Private mobjConfiguration As TradEConnectUC.Configuration
        Private txtCRNumber As New TextBox
        Private txtName1 As New TextBox
        Private txtName2 As New TextBox
        Private txtCommunicationDirectory As New TextBox
        Private txtGSTRate As New TextBox
        Private WithEvents btnOK As New Button
        Private WithEvents btnCancel As New Button

        Public Sub New(ByVal objConfiguration As TradEConnectUC.Configuration)
            mobjConfiguration = objConfiguration
            Text = "iTradeConnect - System Configuration"
            FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterScreen
            MaximizeBox = False
            MinimizeBox = False
            ClientSize = New Size(460, 200)
            Dim intTop As Integer = 12
            ' Each pass adds one label and its text box, 30 pixels below the last. The five rows
            ' start at 12, 42, 72, 102 and 132, and the last box ends at 154, just above the
            ' buttons at 164. Labels sit 3 pixels lower so they line up with the text in the
            ' boxes.
            For Each objField As KeyValuePair(Of String, TextBox) In New KeyValuePair(Of String, TextBox)() { _
                    New KeyValuePair(Of String, TextBox)("Company CR Number :", txtCRNumber), New KeyValuePair(Of String, TextBox)("Company Name 1 :", txtName1), _
                    New KeyValuePair(Of String, TextBox)("Company Name 2 :", txtName2), _
                    New KeyValuePair(Of String, TextBox)("Communication Directory :", txtCommunicationDirectory), _
                    New KeyValuePair(Of String, TextBox)("GST Rate (%) :", txtGSTRate)}
                Dim lblField As New Label
                lblField.Text = objField.Key
                lblField.Location = New Point(12, intTop + 3)
                lblField.AutoSize = True
                Controls.Add(lblField)
                objField.Value.SetBounds(180, intTop, 268, 22)
                Controls.Add(objField.Value)
                intTop += 30
            Next
            btnOK.Text = "OK"
            btnOK.SetBounds(292, 164, 75, 26)
            btnCancel.Text = "Cancel"
            btnCancel.SetBounds(373, 164, 75, 26)
            ' Only Cancel carries a DialogResult, so it closes the dialog by itself. OK closes it
            ' only when the click handler sets DialogResult after a successful save.
            btnCancel.DialogResult = Windows.Forms.DialogResult.Cancel
            Controls.AddRange(New Control() {btnOK, btnCancel})
            ' Enter runs the OK click handler and Esc presses Cancel.
            AcceptButton = btnOK
            CancelButton = btnCancel
            With mobjConfiguration
                txtCRNumber.Text = .CompanyCRNumber
                ' A stored CR number is the key of the company's row, so it is locked. Only a
                ' blank one, as on the first run, can be typed in.
                txtCRNumber.ReadOnly = Trim(.CompanyCRNumber) <> ""
                txtName1.Text = .CompanyName1
                txtName2.Text = .CompanyName2
                txtCommunicationDirectory.Text = .CommunicationDirectory
                txtGSTRate.Text = .GSTRate
            End With
        End Sub

        ''' <summary>
        ''' After a successful OK, this is the trimmed CR number that was just saved or updated.
        ''' </summary>
        Public ReadOnly Property CompanyRegistrationNumber() As String
            Get
                Return mobjConfiguration.CompanyCRNumber
            End Get
        End Property

        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
            ' Both the CR number and Name 1 are required. When either is blank, nothing is saved
            ' and the dialog stays open.
            If txtCRNumber.Text.Trim = "" Or txtName1.Text.Trim = "" Then
                MessageBox.Show("Please enter the company CR number and name.", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            Try
                With mobjConfiguration
                    ' The trimmed texts are copied in before the save is tried, so after a failed
                    ' save the object already holds the typed values.
                    .CompanyCRNumber = txtCRNumber.Text.Trim
                    .CompanyName1 = txtName1.Text.Trim
                    .CompanyName2 = txtName2.Text.Trim
                    .CommunicationDirectory = txtCommunicationDirectory.Text.Trim
                    .GSTRate = txtGSTRate.Text.Trim
                    ' Whether a row with this CR number already exists decides between Save and
                    ' Update. CInt converts the provider's COUNT(*) number.
                    If CInt(TradEConnectDC.DBHelper.ExecuteScalar("SELECT COUNT(*) FROM ttec_configuration_code WHERE Company_CR_Number = @p0", .CompanyCRNumber)) = 0 Then
                        .Save()
                        ' Once the new company's row is stored, the first run's row with a blank
                        ' CR number is removed. The blank check above means the row just saved
                        ' can't match. If Save throws, this line is skipped and the blank row
                        ' stays.
                        TradEConnectDC.DBHelper.ExecuteNonQuery("DELETE FROM ttec_configuration_code WHERE Company_CR_Number = @p0", "")
                    Else
                        .Update()
                    End If
                End With
                ' Setting DialogResult closes the modal dialog with OK.
                DialogResult = Windows.Forms.DialogResult.OK
            Catch ex As Exception
                ' On failure the dialog stays open for a retry or Cancel, and the exception is
                ' also written to the error log.
                MessageBox.Show("TradeConnect Error: " & ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                TradEConnectDC.ErrorDatabase.LogException(ex)
            End Try
        End Sub
    End Class
End Namespace
