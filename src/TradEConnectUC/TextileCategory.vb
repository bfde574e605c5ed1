' Placeholder (owned by issue 6): TextileCategory, with only the members its callers use
Namespace Global.TradEConnectUC

    Public Partial Class TextileCategory
        Public Event ObjectChanged(ByVal sender As Object, ByVal e As TradEConnectUC.ChangedEventArgs)
        Public Property CategoryCode As Object
        Public Property Country As Object
        Public Function Delete(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Property Desc1 As Object
        Public Property Desc10 As Object
        Public Property Desc11 As Object
        Public Property Desc12 As Object
        Public Property Desc13 As Object
        Public Property Desc2 As Object
        Public Property Desc3 As Object
        Public Property Desc4 As Object
        Public Property Desc5 As Object
        Public Property Desc6 As Object
        Public Property Desc7 As Object
        Public Property Desc8 As Object
        Public Property Desc9 As Object
        Public Property QuotaIndicator As Object
        Public Property UOM As Object
    End Class
End Namespace
