Namespace Global.TradEPermit

    ''' <summary>The duty and GST of the CR number's In Payment and In Non Payment messages.</summary>
    Public Class frmGSTDutyPayment
        Inherits frmPermitList

        Public Sub New()
            MyBase.New("GST/Duty Payment Report")
            mstrSQL = "SELECT m.Job_Number, m.Message_Type, m.Message_Status, m.Date_Created, s.Total_Customs_Duty_Amount, " & _
                "s.Total_Excise_Duty_Amount, s.Total_Goods_Services_Tax_Amount, s.Total_Amount_Payable FROM ttec_ted_trade_net_message m " & _
                "JOIN ttec_ted_summary s ON s.Job_Number = m.Job_Number AND s.CR_Number = m.CR_Number AND s.User_ID = m.User_ID " & _
                "WHERE m.CR_Number = @p0 AND (m.Message_Type LIKE 'IPT%' OR m.Message_Type LIKE 'INP%') ORDER BY m.Job_Number"
        End Sub
    End Class

    ''' <summary>The declarations and updates of the CR number that have been sent (status S).</summary>
    Public Class frmSubmittedDeclaration
        Inherits frmPermitList

        Public Sub New()
            MyBase.New("Submitted Declaration Report")
            mstrSQL = "SELECT Job_Number, Message_Type, User_ID, Date_Created FROM ttec_ted_trade_net_message WHERE CR_Number = @p0 " & _
                "AND (Message_Type LIKE '%DEC' OR Message_Type LIKE '%UPD') AND Message_Status = 'S' ORDER BY Job_Number"
        End Sub
    End Class

    ''' <summary>The update declarations and update permits of the CR number with their update indicator.</summary>
    Public Class frmUpdate
        Inherits frmPermitList

        Public Sub New()
            MyBase.New("Update Report")
            mstrSQL = "SELECT m.Job_Number, m.Message_Type, u.Update_Indicator_Code, m.Message_Status, m.User_ID, m.Date_Created " & _
                "FROM ttec_ted_trade_net_message m JOIN ttec_ted_declaration_update u ON u.Job_Number = m.Job_Number " & _
                "AND u.CR_Number = m.CR_Number AND u.User_ID = m.User_ID WHERE m.CR_Number = @p0 ORDER BY m.Job_Number"
        End Sub
    End Class

    ''' <summary>The audit trail of the CR number, latest first.</summary>
    Public Class frmAuditTrail
        Inherits frmPermitList

        Public Sub New()
            MyBase.New("Audit Trail Report")
            mstrSQL = "SELECT Audit_DateTime, UserID, Module_Name, Description FROM ttec_audit_trail WHERE CRNumber = @p0 ORDER BY Audit_ID DESC"
        End Sub
    End Class

    ''' <summary>How many messages of each type each user of the CR number has.</summary>
    Public Class frmUserStatistics
        Inherits frmPermitList

        Public Sub New()
            MyBase.New("User Statistics Report")
            mstrSQL = "SELECT User_ID, Message_Type, COUNT(*) AS Messages FROM ttec_ted_trade_net_message WHERE CR_Number = @p0 " & _
                "GROUP BY User_ID, Message_Type ORDER BY User_ID, Message_Type"
        End Sub
    End Class

    ''' <summary>The conditions (header remarks) of the CR number's permits.</summary>
    Public Class frmPermitCondition
        Inherits frmPermitList

        Public Sub New()
            MyBase.New("Permit Condition Report")
            mstrSQL = "SELECT m.Job_Number, m.Message_Type, r.Sequence_Number, r.Remarks FROM ttec_ted_trade_net_message m " & _
                "JOIN ttec_ted_header_remarks r ON r.Job_Number = m.Job_Number AND r.CR_Number = m.CR_Number AND r.User_ID = m.User_ID " & _
                "WHERE m.CR_Number = @p0 AND (m.Message_Type LIKE '%PMT' OR m.Message_Type LIKE '%UPT' OR m.Message_Type LIKE '%DCI') " & _
                "ORDER BY m.Job_Number, r.Sequence_Number"
        End Sub
    End Class

    ''' <summary>The declarations and updates of the CR number with their status.</summary>
    Public Class frmReplyStatus
        Inherits frmPermitList

        Public Sub New()
            MyBase.New("No Reply/Status Report")
            mstrSQL = "SELECT Job_Number, Message_Type, Message_Status, User_ID, Date_Created FROM ttec_ted_trade_net_message " & _
                "WHERE CR_Number = @p0 AND (Message_Type LIKE '%DEC' OR Message_Type LIKE '%UPD') ORDER BY Message_Status, Job_Number"
        End Sub
    End Class

    ''' <summary>The customs procedure codes the CR number's messages use, with how many use each.</summary>
    Public Class frmCustomsCommonCodes
        Inherits frmPermitList

        Public Sub New()
            MyBase.New("Customs Common Codes Report")
            mstrSQL = "SELECT Customs_Procedure_Code, COUNT(*) AS Messages FROM ttec_ted_header_customs_procedure_code " & _
                "WHERE CR_Number = @p0 GROUP BY Customs_Procedure_Code ORDER BY Customs_Procedure_Code"
        End Sub
    End Class
End Namespace
