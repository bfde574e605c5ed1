Namespace Global.TradEConnectUC

    ''' <summary>A CASC product code of an HS short code (ttec_casc_product_code_link_hs), keyed by InhouseShortCode &amp; CASCProductCode.</summary>
    Public Class CASCProductLinkHS
        Inherits BusinessBase

        Public Sub New()
            MyBase.New("ttec_casc_product_code_link_hs", "Inhouse_Short_Code", "CASC_Product_Code")
        End Sub

        Public Property InhouseShortCode As String
        Public Property CASCProductCode As String
        Public Property CASCProductQuantity As Double
        Public Property CASCProductUOM As String
        Public Property Description1 As String
        Public Property ImportIndicator As Boolean
        Public Property IMControlDepartement As String
        Public Property IMCDDescription As String
        Public Property ExportIndicator As Boolean
        Public Property EXControlDepartement As String
        Public Property EXCDDescription As String
        Public Property TranshipmentIndicator As Boolean
        Public Property TPControlDepartement As String
        Public Property TPCDDescription As String
        Public Property ReleaseNumber As String
        Public Property ReleaseDate As Date
        Public Property PreviousReleaseNumber As String
        Public Property PreviousReleaseDate As Date
        Public Property ReferenceID As String
        Public Property EffectiveDate As Date
        Public Property ExpiryDate As Date
    End Class
End Namespace
