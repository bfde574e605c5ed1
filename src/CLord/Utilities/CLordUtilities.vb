Namespace Global.CLord.Utilities

    ' The older names of the CalnoRix.Utilities classes: each one is the same class under its CLord name.

    Public Class CLordRegReader
        Inherits CalnoRix.Utilities.CalnoRixRegReader
    End Class

    Public Class CLordExceptionEvent
        Inherits CalnoRix.Utilities.CalnoRixExceptionEvent
    End Class

    Public Class CLordPassword
        Inherits CalnoRix.Utilities.CalnoRixPassword
    End Class

    Public Class CLordException
        Inherits CalnoRix.Utilities.CalnoRixException

        Public Sub New(ByVal strMessage As String)
            MyBase.New(strMessage)
        End Sub
    End Class
End Namespace
