Namespace Global.TradEConnectUC

    ''' <summary>The processing codes of a customs procedure code (ttec_customs_processing_code_link_hs).</summary>
    Public Class CustomsProcessingCodeLinkHS
        Inherits BusinessBase

        Public Sub New()
            MyBase.New("ttec_customs_processing_code_link_hs", "Inhouse_Short_Code", "AdditionalProcedureCode", "CustomsProcedureCode", "ProcessingCodeOne")
        End Sub

        Public Property InhouseShortCode As String
        Public Property AdditionalProcedureCode As String
        Public Property CustomsProcedureCode As String
        Public Property ProcessingCodeOne As String
        Public Property ProcessingCodeTwo As String
        Public Property ProcessingCodeThree As String
    End Class
End Namespace
