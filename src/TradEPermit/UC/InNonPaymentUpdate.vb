Namespace Global.TradEPermit.UC

    ''' <summary>An update of an InNonPayment declaration: the declaration as amended and the update part, saved under one job number.</summary>
    Public Class InNonPaymentUpdate
        Inherits DeclarationRecord

        Public ReadOnly Property InNonPayment As InNonPayment
        Public ReadOnly Property InNonPaymentUpdate As New DeclarationUpdate

        Public Sub New()
            InNonPayment = New InNonPayment()
        End Sub

        Public Sub New(ByVal strJobNumber As String, ByVal strCRNumber As String, ByVal strUserID As String)
            MyBase.New(strJobNumber, strCRNumber, strUserID)
            InNonPayment = New InNonPayment(strJobNumber, strCRNumber, strUserID)
        End Sub
    End Class
End Namespace
