' Placeholder (owned by issue 3): CLordConstant, with only the members its callers use
Namespace Global.CLord.Utilities

    Public Module CLordConstant
        Public Function MinDate(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
    End Module
End Namespace
