Namespace Global.TradEPermit.UC

    ''' <summary>The update part of an update declaration (amendment, cancellation): its update indicator code.</summary>
    Public Class DeclarationUpdate
        Inherits PermitRecord

        Public Property UpdateIndicatorCode As String
    End Class
End Namespace
