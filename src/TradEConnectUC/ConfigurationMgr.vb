Namespace Global.TradEConnectUC

    ''' <summary>Every Configuration, keyed by CompanyCRNumber; one shared instance, loaded on first use.</summary>
    Public Class ConfigurationMgr
        Inherits DictionaryBase

        Private Shared mobjInstance As ConfigurationMgr

        ''' <summary>
        ''' Builds the dictionary from a full Configurations load on the first call. Later calls
        ''' return that same instance without rereading the table.
        ''' </summary>
        Public Shared Function GetInstance() As ConfigurationMgr
            If mobjInstance Is Nothing Then
                Dim objMgr As New ConfigurationMgr()
                For Each objConfig As Configuration In New Configurations(True)
                    ' Assigning by key rather than calling Add means a repeated CR number replaces
                    ' the earlier entry instead of throwing.
                    objMgr.Dictionary(objConfig.CompanyCRNumber) = objConfig
                Next
                ' Assigned after every row is added, so if loading throws, mobjInstance stays
                ' Nothing and the next call tries again.
                mobjInstance = objMgr
            End If
            Return mobjInstance
        End Function
    End Class
End Namespace
