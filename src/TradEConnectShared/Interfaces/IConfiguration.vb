Namespace Global.TradEConnectShared.Interfaces

    ''' <summary>Reads the system configuration of a company.</summary>
    Public Interface IConfiguration
        Function LoadRecord(ByVal strCRNumber As String) As Structures.structConfiguration
    End Interface
End Namespace
