Namespace Global.TradEPermit.UC

    ''' <summary>The certificate details of an item (ttec_ted_item_certificate).</summary>
    Public Class ItemCertificate
        Inherits PermitRecord

        Public ReadOnly Property ItemDescriptions As New List(Of ItemCertificateDescription)
        Public Property CertificateHSCode As String
        Public Property ContentPercent As Integer
        Public Property ItemCertificateQuantity As Double
        Public Property ItemCertificateUOM As String
        Public Property ItemInvoiceDate As Date
        Public Property ItemInvoiceNumber As String
        Public Property ItemValue As Double
        Public Property ManufacturingCostDate As Date
        Public Property OriginCriterion1 As String
        Public Property OriginCriterion2 As String
        Public Property OriginCriterion3 As String
        Public Property TextileCategoryCode As String
        Public Property TextileQuotaQuantity As Double
        Public Property TextileQuotaUOM As String
    End Class
End Namespace
