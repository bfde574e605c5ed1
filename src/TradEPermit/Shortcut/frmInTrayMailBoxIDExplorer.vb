' Placeholder (owned by issue 8): frmInTrayMailBoxIDExplorer, with only the members its callers use
Namespace Global.TradEPermit.Shortcut

    Public Class frmInTrayMailBoxIDExplorer
        Inherits System.Windows.Forms.Form
        Public Function Bind_Controls(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Property DisplayAccountType As Object
        Public Property DisplayCRNumber As Object
        Public Property DisplayMailboxID As Object
        Public Property DisplayUserID As Object
    End Class
End Namespace
