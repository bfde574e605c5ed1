Namespace Global.TradEPermit.UC

    Public Class Item
        Inherits PermitRecord

        Public ReadOnly Property ItemCertificate As New ItemCertificate
        Public ReadOnly Property ItemCASCProducts As New List(Of ItemCASCProduct)
        Public ReadOnly Property ItemDescriptions As New List(Of ItemDescription)
        Public ReadOnly Property ItemMarksAndNumbers As New List(Of ItemMarksAndNumbers)
        Public Property AlcoholPercentQuantity As Double
        Public Property BrandName As String
        Public Property CIFFOBAmount As Double
        Public Property CRNumber As String
        Public Property CountryOrigin As String
        Public Property CurrentLotNumber As String
        Public Property CustomsDutyRateAmount As Double
        Public Property CustomsDutyRateUOM As String
        Public Property CustomsDutyRateValue As Double
        Public Property CustomsDutyRefundAmount As Double
        Public Property DangerousGoodsIndicator As String
        Public Property DutiableQuantity As Double
        Public Property DutiableUOM As String
        Public Property EngineCapacityCode As String
        Public Property EngineCapacityValue As Double
        Public Property ExciseDutyRateAmount As Double
        Public Property ExciseDutyRateUOM As String
        Public Property ExciseDutyRateValue As Double
        Public Property ExciseDutyRefundAmount As Double
        Public Property GoodsServicesTaxAmount As Double
        Public Property GoodsServicesTaxPercent As Integer
        Public Property GoodsServicesTaxRefundAmount As Double
        Public Property HSCode As String
        Public Property InHAWBHUCRHBLNumber As String
        Public Property InMAWBOUCROBLNumber As String
        Public Property InPackQuantity As Integer
        Public Property InPackUOM As String
        Public Property InmostPackQuantity As Integer
        Public Property InmostPackUOM As String
        Public Property InnerPackQuantity As Integer
        Public Property InnerPackUOM As String
        Public Property ItemInvoiceNumber As String
        Public Property ItemQuantity As Double
        Public Property ItemUOM As String
        Public Property JobNumber As String
        Public Property LastSellingPriceAmount As Double
        Public Property Marking As String
        Public Property ModelDescription As String
        Public Property OptionalItemChargeAmount As Double
        Public Property OptionalItemChargeCurrencyCode As String
        Public Property OptionalItemChargeExchangeRate As Double
        Public Property OriginalRegistrationDate As Date
        Public Property OtherTaxAmount As Double
        Public Property OtherTaxRateUOM As String
        Public Property OtherTaxRateValue As Double
        Public Property OtherTaxRefundAmount As Double
        Public Property OutHAWBHUCRHBLNumber As String
        Public Property OutMAWBOUCROBLNumber As String
        Public Property OuterPackQuantity As Integer
        Public Property OuterPackUOM As String
        Public Property PreferentialCode As String
        Public Property PreviousLotNumber As String
        Public Property SequenceNumber As Integer
        Public Property TotalDutiableQuantity As Double
        Public Property TotalDutiableUOM As String
        Public Property UnitPriceAmount As Double
        Public Property UnitPriceCurrencyCode As String
        Public Property UnitPriceExchangeRate As Double
        Public Property UserID As String

        Protected Friend Overrides Function ChildKeyColumn() As String
            Return "Item_Number"
        End Function
    End Class
End Namespace
