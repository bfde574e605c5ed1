' Placeholder (owned by issue 7): InPayment, with only the members its callers use
Namespace Global.TradEPermit.UC

    Public Class InPayment
        Public Property Cargo As Object
        Public Function CargoTransportEquipments(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Property Header As Object
        Public Function HeaderCustomsProcedureCodes(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Function HeaderRemarks(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Function Invoices(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Function Items(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Function Licences(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Function LoadRecord(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Property Parties As Object
        Public Function Save(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Property Summary As Object
        Public Property SupportingDocRefs As Object
        Public Property TradeNetMessage As Object
        Public Function Transports(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Sub New()
        End Sub
        Public Sub New(ParamArray args() As Object)
            Throw New NotImplementedException("Pending")
        End Sub
    End Class
End Namespace
