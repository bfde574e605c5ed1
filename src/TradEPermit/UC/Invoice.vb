Namespace Global.TradEPermit.UC

    Public Class Invoice
        Inherits PermitRecord

        Public Property CRNumber As String
        Public Property FreightChargeAmount As Double
        Public Property FreightChargeCurrencyCode As String
        Public Property FreightChargeExchangeRate As Double
        Public Property FreightChargePercent As Double
        Public Property InsuranceChargeAmount As Double
        Public Property InsuranceChargeCurrencyCode As String
        Public Property InsuranceChargeExchangeRate As Double
        Public Property InsuranceChargePercent As Double
        Public Property InvoiceDate As Date
        Public Property InvoiceNumber As String
        Public Property JobNumber As String
        Public Property OtherTaxableChargeAmount As Double
        Public Property OtherTaxableChargeCurrencyCode As String
        Public Property OtherTaxableChargeExchangeRate As Double
        Public Property OtherTaxableChargePercent As Double
        Public Property SequenceNumber As Integer
        Public Property SupplierManufacturerCode As String
        Public Property SupplierManufacturerName1 As String
        Public Property SupplierManufacturerName2 As String
        Public Property TotalInvoiceAmount As Double
        Public Property TotalInvoiceCurrencyCode As String
        Public Property TotalInvoiceExchangeRate As Double
        Public Property UnitPriceTermType As String
        Public Property UserID As String
    End Class
End Namespace
