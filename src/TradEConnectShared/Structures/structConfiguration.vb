Namespace Global.TradEConnectShared.Structures

    ''' <summary>One row of ttec_configuration_code, as ConfigurationDC.LoadRecord returns it.</summary>
    Public Structure structConfiguration
        Public CompanyCRNumber As String
        Public CompanyName1 As String
        Public CompanyName2 As String
        Public CommunicationDirectory As String
        Public GSTRate As String
    End Structure
End Namespace
