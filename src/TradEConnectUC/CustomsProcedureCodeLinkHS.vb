' Placeholder (owned by issue 6): the code-table record, only the members the update forms call.
Namespace Global.TradEConnectUC
    Public Class CustomsProcedureCodeLinkHS
        Public Property ReleaseNumber As Object
        Public Property ReleaseDate As Object
        Public Property ReferenceID As Object
        Public Property PreviousReleaseNumber As Object
        Public Property PreviousReleaseDate As Object
        Public Property InhouseShortCode As Object
        Public Property ExpiryDate As Object
        Public Property EffectiveDate As Object
        Public Property Description As Object
        Public Property CustomsProcedureCode As Object
        Public Property AdditionalProcedureCode As Object
        Public Sub LoadRecord()
            Throw New NotImplementedException("Pending")
        End Sub
        Public Function Save() As Boolean
            Throw New NotImplementedException("Pending")
        End Function
        Public Function Update(Optional ByVal strInhouseShortCode As String = "", Optional ByVal strAdditionalProcedureCode As String = "", Optional ByVal strCustomsProcedureCode As String = "") As Boolean
            Throw New NotImplementedException("Pending")
        End Function
        Public Function Delete() As Boolean
            Throw New NotImplementedException("Pending")
        End Function
    End Class
End Namespace
