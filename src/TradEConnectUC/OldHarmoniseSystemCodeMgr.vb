Namespace Global.TradEConnectUC

    ''' <summary>The cached AHTN2017 HS codes kept aside at the cut-over (ttec_harmonise_system_code_ahtn2017).</summary>
    Public Class OldHarmoniseSystemCodeMgr
        Inherits BusinessMgr(Of OldHarmoniseSystemCodeMgr, HarmoniseSystemCode)

        Protected Overrides ReadOnly Property TableName() As String
            Get
                Return "ttec_harmonise_system_code_ahtn2017"
            End Get
        End Property
    End Class
End Namespace
