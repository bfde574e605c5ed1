' Placeholder (owned by issue 8): frmCancellation, with only the members its callers use
Namespace Global.TradEPermit.Cancel

    Public Class frmCancellation
        Inherits System.Windows.Forms.Form
        Public Shared Function Bind_Controls(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Shared Property CRNumber As Object
        Public Shared Property MailboxID As Object
        Public Shared Property MessageType As Object
        Public Shared Property RecordType As Object
        Public Shared Property UpdateType As Object
        Public Shared Property UserID As Object
        Public Sub New()
        End Sub
        Public Sub New(ParamArray args() As Object)
            Throw New NotImplementedException("Pending")
        End Sub
    End Class
End Namespace
