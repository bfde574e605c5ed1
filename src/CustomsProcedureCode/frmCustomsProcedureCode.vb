Namespace Global.CustomsProcedureCode

    ''' <summary>The edit form of a customs procedure code and the processing codes of its first processing-code row.</summary>
    Public Class frmCustomsProcedureCode
        Inherits CalnoRix.Windows.Control.Base.frmCodeMaintenance

        Public Sub New(ByVal objRecord As TradEConnectUC.CustomsProcedureCodeLinkHS)
            MyBase.New("Customs Procedure Code", objRecord, New String() {"InhouseShortCode", "AdditionalProcedureCode", "CustomsProcedureCode"})
            ' The form only edits item 0 of the processing-code list. A record with no such row
            ' gets an empty one first, so the indexing below can't fail. Any later rows are left
            ' as they are.
            If objRecord.CustomsProcessingCodeLinkHSs.Count = 0 Then objRecord.CustomsProcessingCodeLinkHSs.Add(New TradEConnectUC.CustomsProcessingCodeLinkHS)
            For Each strProperty As String In New String() {"ProcessingCodeOne", "ProcessingCodeTwo", "ProcessingCodeThree"}
                ' Each processing-code field is bound by reflection to that first child row, not
                ' to the record itself.
                AddField(objRecord.CustomsProcessingCodeLinkHSs(0), GetType(TradEConnectUC.CustomsProcessingCodeLinkHS).GetProperty(strProperty))
            Next
        End Sub
    End Class
End Namespace
