' Placeholder (owned by issue 8): frmCustomsCommonCodes, with only the members its callers use
Namespace Global.TradEPermit

    Public Class frmCustomsCommonCodes
        Inherits System.Windows.Forms.Form
        Public Function Bind_Controls(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Property DisplayCRNumber As Object
        Public Property DisplayUserID As Object
    End Class
End Namespace
