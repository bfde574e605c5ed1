Namespace Global.TradEConnectUC

    ''' <summary>A prohibition order type (ttec_prohibition_order_type), keyed by POTypeCode.</summary>
    Public Class ProhibitionOrderType
        Inherits BusinessBase

        Public Sub New()
            MyBase.New("ttec_prohibition_order_type", "PO_Type_Code")
        End Sub

        Public Property POTypeCode As String
        Public Property POTypeDescription As String
    End Class
End Namespace
