Namespace Global.CLord.Windows.Control.Base

    ''' <summary>The CLord name of CalnoRix.Windows.Control.Base.frmReportViewer.</summary>
    Public Class frmReportViewer
        Inherits CalnoRix.Windows.Control.Base.frmReportViewer

        Public Sub New(ByVal strReportName As String, ByVal bolShowGroupTree As Boolean)
            MyBase.New(strReportName, bolShowGroupTree)
        End Sub
    End Class
End Namespace
