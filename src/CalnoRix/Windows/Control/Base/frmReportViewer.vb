' Placeholder (owned by issue 6): frmReportViewer, with only the members its callers use
Namespace Global.CalnoRix.Windows.Control.Base

    Public Class frmReportViewer
        Inherits System.Windows.Forms.Form
        Public Sub New()
        End Sub
        Public Sub New(ParamArray args() As Object)
            Throw New NotImplementedException("Pending")
        End Sub
    End Class
End Namespace
