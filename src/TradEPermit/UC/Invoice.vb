' Placeholder (owned by issue 7): Invoice, with only the members its callers use
Namespace Global.TradEPermit.UC

    Public Class Invoice
        Public Property CRNumber As Object
        Public Property FreightChargeAmount As Object
        Public Property FreightChargeCurrencyCode As Object
        Public Property FreightChargeExchangeRate As Object
        Public Property FreightChargePercent As Object
        Public Property InsuranceChargeAmount As Object
        Public Property InsuranceChargeCurrencyCode As Object
        Public Property InsuranceChargeExchangeRate As Object
        Public Property InsuranceChargePercent As Object
        Public Property InvoiceDate As Object
        Public Property InvoiceNumber As Object
        Public Property JobNumber As Object
        Public Property OtherTaxableChargeAmount As Object
        Public Property OtherTaxableChargeCurrencyCode As Object
        Public Property OtherTaxableChargeExchangeRate As Object
        Public Property OtherTaxableChargePercent As Object
        Public Property SequenceNumber As Object
        Public Property SupplierManufacturerCode As Object
        Public Property SupplierManufacturerName1 As Object
        Public Property SupplierManufacturerName2 As Object
        Public Property TotalInvoiceAmount As Object
        Public Property TotalInvoiceCurrencyCode As Object
        Public Property TotalInvoiceExchangeRate As Object
        Public Property UnitPriceTermType As Object
        Public Property UserID As Object
    End Class
End Namespace
