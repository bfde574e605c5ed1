Imports TradEConnectShared

Namespace Global.TradEConnectDC

    ''' <summary>Reads a company's row of ttec_configuration_code.</summary>
    Public Class ConfigurationDC
        Implements TradEConnectShared.Interfaces.IConfiguration

        ''' <summary>The configuration of the company; a company with no row gets blank values.</summary>
        Public Function LoadRecord(ByVal strCRNumber As String) As Structures.structConfiguration Implements Interfaces.IConfiguration.LoadRecord
            Dim strConfig As New Structures.structConfiguration()
            ' The trimmed CR number is the key, bound as @p0.
            Dim dtConfig As DataTable = DBHelper.GetDataTable("SELECT * FROM ttec_configuration_code WHERE Company_CR_Number = @p0", Trim(strCRNumber))
            ' The returned CR number is the trimmed input even when there is no row, so the caller
            ' always gets its key back.
            strConfig.CompanyCRNumber = Trim(strCRNumber)
            ' Every text field starts as "" and not Nothing, so a missing row or a NULL column
            ' gives blanks that callers can trim and compare.
            strConfig.CompanyName1 = ""
            strConfig.CompanyName2 = ""
            strConfig.CommunicationDirectory = ""
            strConfig.GSTRate = ""
            If dtConfig.Rows.Count > 0 Then
                ' If several rows share the CR number, only the first one the query returns is
                ' used.
                Dim drConfig As DataRow = dtConfig.Rows(0)
                If Not IsDBNull(drConfig("Company_Name_1")) Then strConfig.CompanyName1 = CStr(drConfig("Company_Name_1"))
                If Not IsDBNull(drConfig("Company_Name_2")) Then strConfig.CompanyName2 = CStr(drConfig("Company_Name_2"))
                If Not IsDBNull(drConfig("Communication_Directory")) Then strConfig.CommunicationDirectory = CStr(drConfig("Communication_Directory"))
                If Not IsDBNull(drConfig("GST_Rate")) Then strConfig.GSTRate = CStr(drConfig("GST_Rate"))
            End If
            Return strConfig
        End Function
    End Class
End Namespace
