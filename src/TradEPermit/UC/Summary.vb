Namespace Global.TradEPermit.UC

    ''' <summary>The totals of a declaration (ttec_ted_summary).</summary>
    Public Class Summary
        Inherits PermitRecord

        Public Property NumberOfItems As Integer
        Public Property TotalAmountPayable As Double
        Public Property TotalCIFFOBAmount As Double
        Public Property TotalCustomsDutyAmount As Double
        Public Property TotalCustomsDutyRefundAmount As Double
        Public Property TotalExciseDutyAmount As Double
        Public Property TotalExciseDutyRefundAmount As Double
        Public Property TotalGoodsServicesTaxAmount As Double
        Public Property TotalGoodsServicesTaxRefundAmount As Double
        Public Property TotalGrossWeightUOM As String
        Public Property TotalGrossWeightValue As Double
        Public Property TotalOtherTaxAmount As Double
        Public Property TotalOtherTaxRefundAmount As Double
        Public Property TotalOuterPackUOM As String
        Public Property TotalOuterPackValue As Double
    End Class
End Namespace
