Namespace Global.TradEPermit.UC

    ''' <summary>An update of an InNonPayment declaration: the declaration as amended and the update part, saved under one job number.</summary>
    Public Class InNonPaymentUpdate
        Inherits DeclarationRecord

        ''' <summary>
        ''' Each constructor sets this once, and the property is read-only, so the reference can't
        ''' be swapped, though the declaration itself stays mutable.
        ''' </summary>
        Private mobjInNonPayment As InNonPayment
        Public ReadOnly Property InNonPayment() As InNonPayment
            Get
                Return mobjInNonPayment
            End Get
        End Property
        ''' <summary>
        ''' The field initializer runs in both constructors, so this update part is never Nothing.
        ''' </summary>
        Private mobjInNonPaymentUpdate As New DeclarationUpdate
        Public ReadOnly Property InNonPaymentUpdate() As DeclarationUpdate
            Get
                Return mobjInNonPaymentUpdate
            End Get
        End Property

        Public Sub New()
            mobjInNonPayment = New InNonPayment()
        End Sub

        Public Sub New(ByVal strJobNumber As String, ByVal strCRNumber As String, ByVal strUserID As String)
            ' The same three values go to the base record and to the inner declaration, so both
            ' start with a matching job number, CR number and user ID.
            MyBase.New(strJobNumber, strCRNumber, strUserID)
            mobjInNonPayment = New InNonPayment(strJobNumber, strCRNumber, strUserID)
        End Sub
    End Class
End Namespace
