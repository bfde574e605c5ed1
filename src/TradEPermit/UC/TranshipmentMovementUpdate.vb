Namespace Global.TradEPermit.UC

    ''' <summary>An update of a TranshipmentMovement declaration: the declaration as amended and the update part, saved under one job number.</summary>
    Public Class TranshipmentMovementUpdate
        Inherits DeclarationRecord

        ''' <summary>
        ''' Read-only and set only by the constructors, each of which builds a TranshipmentMovement;
        ''' the keyed one passes it the same three keys.
        ''' </summary>
        Private mobjTranshipmentMovement As TranshipmentMovement
        Public ReadOnly Property TranshipmentMovement() As TranshipmentMovement
            Get
                Return mobjTranshipmentMovement
            End Get
        End Property
        ''' <summary>
        ''' Created by its field initializer, so it exists after either constructor.
        ''' </summary>
        Private mobjTranshipmentMovementUpdate As New DeclarationUpdate
        Public ReadOnly Property TranshipmentMovementUpdate() As DeclarationUpdate
            Get
                Return mobjTranshipmentMovementUpdate
            End Get
        End Property

        Public Sub New()
            mobjTranshipmentMovement = New TranshipmentMovement()
        End Sub

        Public Sub New(ByVal strJobNumber As String, ByVal strCRNumber As String, ByVal strUserID As String)
            ' The same three keys go to the base and to the inner TranshipmentMovement, so both
            ' carry identical keys.
            MyBase.New(strJobNumber, strCRNumber, strUserID)
            mobjTranshipmentMovement = New TranshipmentMovement(strJobNumber, strCRNumber, strUserID)
        End Sub
    End Class
End Namespace
