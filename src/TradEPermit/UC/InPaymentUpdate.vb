Namespace Global.TradEPermit.UC

    ''' <summary>An update of an InPayment declaration: the declaration as amended and the update part, saved under one job number.</summary>
    Public Class InPaymentUpdate
        Inherits DeclarationRecord

        Private mobjInPayment As InPayment
        Public ReadOnly Property InPayment() As InPayment
            Get
                Return mobjInPayment
            End Get
        End Property
        Private mobjInPaymentUpdate As New DeclarationUpdate
        Public ReadOnly Property InPaymentUpdate() As DeclarationUpdate
            Get
                Return mobjInPaymentUpdate
            End Get
        End Property

        Public Sub New()
            mobjInPayment = New InPayment()
        End Sub

        Public Sub New(ByVal strJobNumber As String, ByVal strCRNumber As String, ByVal strUserID As String)
            MyBase.New(strJobNumber, strCRNumber, strUserID)
            mobjInPayment = New InPayment(strJobNumber, strCRNumber, strUserID)
        End Sub

        ''' <summary>The message type goes to the message and header of the declaration; the callers pass "" as strReference.</summary>
        Public Sub New(ByVal strJobNumber As String, ByVal strCRNumber As String, ByVal strUserID As String, ByVal strMessageType As String, ByVal strReference As String)
            Me.New(strJobNumber, strCRNumber, strUserID)
            InPayment.TradeNetMessage.MessageType = strMessageType
            InPayment.Header.MessageType = strMessageType
        End Sub
    End Class
End Namespace
