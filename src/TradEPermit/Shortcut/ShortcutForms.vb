Namespace Global.TradEPermit.Shortcut

    ''' <summary>The declarations of every kind, opened for editing.</summary>
    Public Class frmDeclarationEntryExplorer
        Inherits frmPermitExplorer

        Public Sub New()
            MyBase.New("Declarations", "IPTDEC", "INPDEC", "OUTDEC", "TNPDEC", "COODEC")
        End Sub
    End Class

    ''' <summary>The permits received for the login ID; Print shows the chosen one in the report viewer and marks it printed.</summary>
    Public Class frmInTrayExplorer
        Inherits frmPermitExplorer

        Public Sub New()
            MyBase.New("In-Tray by Login ID", "IPTPMT", "IPTUPT", "INPPMT", "INPUPT", "OUTPMT", "OUTUPT", "TNPPMT", "TNPUPT", "COODCI")
            AddButton("&Print", AddressOf btnPrint_Click)
        End Sub

        ''' <summary>
        ''' Writes the chosen permit's header and message to Permit.xml, shows it in the report viewer (whose Print goes
        ''' to the printer) and sets the permit's Permit_Print_Indicator.
        ''' </summary>
        Private Sub btnPrint_Click(ByVal sender As Object, ByVal e As EventArgs)
            If SelectedRow Is Nothing Then Exit Sub
            Dim strJobNumber As String = CStr(SelectedRow("Job_Number"))
            Dim strUserID As String = CStr(SelectedRow("User_ID"))
            Dim dtPermit As DataTable = TradEConnectDC.DBHelper.GetDataTable("SELECT h.*, m.Message_Status, m.Date_Created, m.Received_Interchange_Number " & _
                "FROM ttec_ted_header h JOIN ttec_ted_trade_net_message m ON m.Job_Number = h.Job_Number AND m.CR_Number = h.CR_Number " & _
                "AND m.User_ID = h.User_ID WHERE h.Job_Number = @p0 AND h.CR_Number = @p1 AND h.User_ID = @p2", strJobNumber, DisplayCRNumber, strUserID)
            dtPermit.TableName = "Permit"
            dtPermit.WriteXml(CalnoRix.Utilities.CalnoRixRegReader.getDatabaseDirectory() & "Permit.xml")
            Dim frmReportsViewer As New CalnoRix.Windows.Control.Base.frmReportViewer("Permit", False)
            frmReportsViewer.WindowState = FormWindowState.Maximized
            frmReportsViewer.ShowDialog()
            TradEConnectDC.DBHelper.ExecuteNonQuery("UPDATE ttec_ted_trade_net_message SET Permit_Print_Indicator = @p0 " & _
                "WHERE Job_Number = @p1 AND CR_Number = @p2 AND User_ID = @p3", True, strJobNumber, DisplayCRNumber, strUserID)
            Bind_Controls()
        End Sub
    End Class

    ''' <summary>The permits received for the mailbox ID.</summary>
    Public Class frmInTrayMailBoxIDExplorer
        Inherits frmInTrayExplorer

        Public Sub New()
            Text = "In-Tray by Mailbox ID"
            mblnByUser = False
            mblnByMailbox = True
        End Sub
    End Class
End Namespace
