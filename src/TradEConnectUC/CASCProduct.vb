Namespace Global.TradEConnectUC

    ''' <summary>A CASC product; the HS panels only declare a field of this type.</summary>
    Public Class CASCProduct
    End Class
End Namespace
