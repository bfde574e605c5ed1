Namespace Global.CalnoRix.Utilities

    ''' <summary>An error the program raises with a message meant for the user.</summary>
    Public Class CalnoRixException
        Inherits ApplicationException

        Public Sub New(ByVal strMessage As String)
            MyBase.New(strMessage)
        End Sub
    End Class
End Namespace
