' Placeholder (owned by issue 6): HarmoniseSystemCode, with only the members its callers use
Namespace Global.TradEConnectUC

    Public Partial Class HarmoniseSystemCode
        Public Event ObjectChanged(ByVal sender As Object, ByVal e As TradEConnectUC.ChangedEventArgs)
        Public Property Brand As Object
        Public Property ControlledIndicator As Object
        Public Function Delete(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Property Description1 As Object
        Public Property Description10 As Object
        Public Property Description11 As Object
        Public Property Description2 As Object
        Public Property Description3 As Object
        Public Property Description4 As Object
        Public Property Description5 As Object
        Public Property Description6 As Object
        Public Property Description7 As Object
        Public Property Description8 As Object
        Public Property Description9 As Object
        Public Property DutyRate1Full As Object
        Public Property DutyRate2Excise As Object
        Public Property DutyRate3 As Object
        Public Property DutyRateDescription As Object
        Public Property DutyRateType As Object
        Public Property DutyRateUOM As Object
        Public Property EffectiveDate As Object
        Public Property ExpiryDate As Object
        Public Property ExportCADescription As Object
        Public Property ExportIndicator As Object
        Public Property HSCode As Object
        Public Property HSType As Object
        Public Property HSUOM As Object
        Public Property ImportCADescription As Object
        Public Property ImportIndicator As Object
        Public Property InhouseShortCode As Object
        Public Function LoadRecord(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Property Model As Object
        Public Property OtherTaxRate As Object
        Public Property POBothIndicator As Object
        Public Property PODescription As Object
        Public Property POExportIndicator As Object
        Public Property POImportIndicator As Object
        Public Property PreferentialRate As Object
        Public Property PreviousReleaseDate As Object
        Public Property PreviousReleaseNumber As Object
        Public Property ReferenceID As Object
        Public Property ReleaseDate As Object
        Public Property ReleaseNumber As Object
        Public Property SITCCode As Object
        Public Function Save(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Property SixDigitAHTNIndicator As Object
        Public Property TranshipmentCADescription As Object
        Public Property TranshipmentIndicator As Object
        Public Function Update(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
    End Class
End Namespace
