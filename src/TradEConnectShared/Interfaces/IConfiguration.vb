' Placeholder (owned by issue 3): IConfiguration, with only the members its callers use
Namespace Global.TradEConnectShared.Interfaces

    Public Interface IConfiguration
        Function LoadRecord(ByVal strCompanyCRNumber As String) As TradEConnectShared.Structures.structConfiguration
    End Interface
End Namespace
