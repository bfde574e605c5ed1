' Placeholder (owned by issue 3): RecipientMailbox, with only the members its callers use
Namespace Global.TradEConnectUC

    Public Class RecipientMailbox
        Public Function LoadRecord(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Property ModuleName As Object
        Public Property PrimaryRecipientMailbox As Object
    End Class
End Namespace
