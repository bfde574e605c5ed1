' Placeholder (owned by issue 7): InNonPayment, with only the members its callers use
Namespace Global.TradEPermit.UC

    Public Class InNonPayment
        Public Property Cargo As Object
        Public Function CargoTransportEquipments(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Property Header As Object
        Public Function HeaderCustomsProcedureCodes(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Property HeaderRemarks As Object
        Public Property Invoices As Object
        Public Function Items(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Function Licences(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Function LoadRecord(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Function Parties(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Function Save(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Property Summary As Object
        Public Property SupportingDocRefs As Object
        Public Property TradeNetMessage As Object
        Public Property Transports As Object
        Public Sub New()
        End Sub
        Public Sub New(ParamArray args() As Object)
            Throw New NotImplementedException("Pending")
        End Sub
    End Class
End Namespace
