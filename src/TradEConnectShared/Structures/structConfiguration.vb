' Placeholder (owned by issue 3): structConfiguration, with only the members its callers use
Namespace Global.TradEConnectShared.Structures

    Public Structure structConfiguration
        Public Dummy As Object
        Public Property GSTRate As Object
    End Structure
End Namespace
