' Placeholder (owned by issue 3): CalnoRixError, with only the members its callers use
Namespace Global.CalnoRix.Utilities

    Public Class CalnoRixError
        Public Shared Function GetXMLMessage(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
    End Class
End Namespace
