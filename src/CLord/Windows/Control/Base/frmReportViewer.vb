' Placeholder (owned by issue 6): the CLord name of CalnoRix.Windows.Control.Base.frmReportViewer
Namespace Global.CLord.Windows.Control.Base

    Public Class frmReportViewer
        Inherits CalnoRix.Windows.Control.Base.frmReportViewer
        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(ParamArray args() As Object)
            MyBase.New(args)
        End Sub
    End Class
End Namespace
