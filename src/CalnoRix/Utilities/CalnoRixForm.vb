' Placeholder (owned by issue 3): CalnoRixForm, with only the members its callers use
Namespace Global.CalnoRix.Utilities

    Public Class CalnoRixForm
        Public Function TB_FillDesktop32(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
    End Class
End Namespace
