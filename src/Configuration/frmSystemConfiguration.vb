' Placeholder (owned by issue 4): frmSystemConfiguration, with only the members its callers use
Namespace Global.Configuration

    Public Class frmSystemConfiguration
        Inherits System.Windows.Forms.Form
        Public Property CompanyRegistrationNumber As Object
        Public Sub New()
        End Sub
        Public Sub New(ParamArray args() As Object)
            Throw New NotImplementedException("Pending")
        End Sub
    End Class
End Namespace
