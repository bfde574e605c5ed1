Namespace Global.TradEConnectUC

    ''' <summary>The cached AHTN2022 HS codes staged before the cut-over (ttec_harmonise_system_code_ahtn2022).</summary>
    Public Class NewHarmoniseSystemCodeMgr
        Inherits BusinessMgr(Of NewHarmoniseSystemCodeMgr, HarmoniseSystemCode)

        Protected Overrides ReadOnly Property TableName() As String
            Get
                Return "ttec_harmonise_system_code_ahtn2022"
            End Get
        End Property
    End Class
End Namespace
