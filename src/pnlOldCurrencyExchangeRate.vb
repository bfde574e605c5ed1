' Placeholder (owned by issue 6): pnlOldCurrencyExchangeRate, with only the members its callers use
Public Class pnlOldCurrencyExchangeRate
    Inherits System.Windows.Forms.UserControl
    Public Property CurrencyOldExchangeRateState As Object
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
