Namespace Global.TradEPermit.UC

    ''' <summary>The update part of an update declaration (amendment, cancellation): its update indicator code.</summary>
    Public Class DeclarationUpdate
        Inherits PermitRecord

        Private mstrUpdateIndicatorCode As String
        Public Property UpdateIndicatorCode() As String
            Get
                Return mstrUpdateIndicatorCode
            End Get
            Set(ByVal Value As String)
                mstrUpdateIndicatorCode = Value
            End Set
        End Property
    End Class
End Namespace
