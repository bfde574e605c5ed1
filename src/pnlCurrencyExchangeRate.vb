' Placeholder (owned by issue 6): pnlCurrencyExchangeRate, with only the members its callers use
Public Class pnlCurrencyExchangeRate
    Inherits System.Windows.Forms.UserControl
    Public Property CurrencyExchangeRateState As Object
    Public Function FillComboColumns(ParamArray args() As Object) As Object
        Throw New NotImplementedException("Pending")
    End Function
    Public Function LoadList(ParamArray args() As Object) As Object
        Throw New NotImplementedException("Pending")
    End Function
    Public Function LoadTitle(ParamArray args() As Object) As Object
        Throw New NotImplementedException("Pending")
    End Function
    Public Function LoadXML(ParamArray args() As Object) As Object
        Throw New NotImplementedException("Pending")
    End Function
    Public Property MainProgressBar As Object
End Class
