' Placeholder (owned by issue 11): frmExport, with only the members its callers use
Namespace Global.CCN

    Public Class frmExport
        Inherits System.Windows.Forms.Form
        Public Shared Function Bind_Controls(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Shared Property DisplayCRNumber As Object
        Public Shared Property DisplayUserID As Object
    End Class
End Namespace
