' Placeholder (owned by issue 8): frmCertificateOfOriginExplorer, with only the members its callers use
Namespace Global.TradEPermit.CertificateOfOrigin

    Public Class frmCertificateOfOriginExplorer
        Inherits System.Windows.Forms.Form
        Public Shared Function Bind_Controls(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Shared Property DisplayCRNumber As Object
        Public Shared Property DisplayMailboxID As Object
        Public Shared Property DisplayUserID As Object
        Public Shared Property TaskName As Object
    End Class
End Namespace
