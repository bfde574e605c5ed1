Imports TradEConnectDC

Namespace Global.TradEConnectUC

    ''' <summary>
    ''' A customs procedure code of an HS short code (ttec_customs_procedure_code_link_hs), keyed by InhouseShortCode &amp;
    ''' AdditionalProcedureCode &amp; CustomsProcedureCode, with its processing codes (CustomsProcessingCodeLinkHSs).
    ''' </summary>
    Public Class CustomsProcedureCodeLinkHS
        Inherits BusinessBase

        Private Const PROCESSING_TABLE As String = "ttec_customs_processing_code_link_hs"
        Private Const PROCESSING_WHERE As String = " WHERE Inhouse_Short_Code = @p0 AND AdditionalProcedureCode = @p1 AND CustomsProcedureCode = @p2"

        Public Sub New()
            MyBase.New("ttec_customs_procedure_code_link_hs", "Inhouse_Short_Code", "AdditionalProcedureCode", "CustomsProcedureCode")
        End Sub

        Public Property InhouseShortCode As String
        Public Property AdditionalProcedureCode As String
        Public Property CustomsProcedureCode As String
        Public Property Description As String
        Public Property ReleaseNumber As String
        Public Property ReleaseDate As Date
        Public Property PreviousReleaseNumber As String
        Public Property PreviousReleaseDate As Date
        Public Property ReferenceID As String
        Public Property EffectiveDate As Date
        Public Property ExpiryDate As Date
        Public Property CustomsProcessingCodeLinkHSs As New List(Of CustomsProcessingCodeLinkHS)

        Public Overrides Sub Fill(ByVal drRow As DataRow)
            MyBase.Fill(drRow)
            CustomsProcessingCodeLinkHSs.Clear()
            For Each drCode As DataRow In DBHelper.GetDataTable("SELECT * FROM " & PROCESSING_TABLE & PROCESSING_WHERE, _
                    InhouseShortCode, AdditionalProcedureCode, CustomsProcedureCode).Rows
                Dim objCode As New CustomsProcessingCodeLinkHS
                objCode.Fill(drCode)
                CustomsProcessingCodeLinkHSs.Add(objCode)
            Next
        End Sub

        ''' <summary>Writes the processing codes under this record's key, replacing those stored.</summary>
        Private Sub SaveProcessingCodes()
            DeleteProcessingCodes()
            For Each objCode As CustomsProcessingCodeLinkHS In CustomsProcessingCodeLinkHSs
                objCode.InhouseShortCode = InhouseShortCode
                objCode.AdditionalProcedureCode = AdditionalProcedureCode
                objCode.CustomsProcedureCode = CustomsProcedureCode
                objCode.Save()
            Next
        End Sub

        Private Sub DeleteProcessingCodes()
            DBHelper.ExecuteNonQuery("DELETE FROM " & PROCESSING_TABLE & PROCESSING_WHERE, InhouseShortCode, AdditionalProcedureCode, CustomsProcedureCode)
        End Sub

        Public Overrides Sub Save()
            SaveProcessingCodes()
            MyBase.Save()
        End Sub

        Public Overrides Sub Update()
            SaveProcessingCodes()
            MyBase.Update()
        End Sub

        ''' <summary>Writes this record under its key, which the code updates pass as its three parts.</summary>
        Public Overloads Sub Update(ByVal strInhouseShortCode As String, ByVal strAdditionalProcedureCode As String, ByVal strCustomsProcedureCode As String)
            InhouseShortCode = strInhouseShortCode
            AdditionalProcedureCode = strAdditionalProcedureCode
            CustomsProcedureCode = strCustomsProcedureCode
            Update()
        End Sub

        Public Overrides Sub Delete()
            DeleteProcessingCodes()
            MyBase.Delete()
        End Sub
    End Class
End Namespace
