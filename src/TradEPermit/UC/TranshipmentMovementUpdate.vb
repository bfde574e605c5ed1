' Placeholder (owned by issue 7): TranshipmentMovementUpdate, with only the members its callers use
Namespace Global.TradEPermit.UC

    Public Class TranshipmentMovementUpdate
        Public Property TranshipmentMovement As Object
        Public Property TranshipmentMovementUpdate As Object
        Public Sub New()
        End Sub
        Public Sub New(ParamArray args() As Object)
            Throw New NotImplementedException("Pending")
        End Sub
    End Class
End Namespace
