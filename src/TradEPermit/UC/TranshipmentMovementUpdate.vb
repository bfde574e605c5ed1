Namespace Global.TradEPermit.UC

    ''' <summary>An update of a TranshipmentMovement declaration: the declaration as amended and the update part, saved under one job number.</summary>
    Public Class TranshipmentMovementUpdate
        Inherits DeclarationRecord

        Public ReadOnly Property TranshipmentMovement As TranshipmentMovement
        Public ReadOnly Property TranshipmentMovementUpdate As New DeclarationUpdate

        Public Sub New()
            TranshipmentMovement = New TranshipmentMovement()
        End Sub

        Public Sub New(ByVal strJobNumber As String, ByVal strCRNumber As String, ByVal strUserID As String)
            MyBase.New(strJobNumber, strCRNumber, strUserID)
            TranshipmentMovement = New TranshipmentMovement(strJobNumber, strCRNumber, strUserID)
        End Sub
    End Class
End Namespace
