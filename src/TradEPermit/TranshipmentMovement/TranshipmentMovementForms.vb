Namespace Global.TradEPermit.TranshipmentMovement

    Public Class frmTranshipmentMovementDeclaration
        Inherits frmPermitDeclaration

        ''' <summary>
        ''' The declaration form takes the record to show from its caller and hands it unchanged to
        ''' frmPermitDeclaration.
        ''' </summary>
        Public Sub New(ByVal objTranshipmentMovement As TradEPermit.UC.TranshipmentMovement)
            MyBase.New(objTranshipmentMovement)
        End Sub
    End Class

    Public Class frmTranshipmentMovementExplorer
        Inherits frmPermitExplorer

        Public Sub New()
            ' The second argument is the same code that opens the caption, so an edit to one
            ' should be made to the other.
            MyBase.New("TNPDEC - Transhipment/Movement Declarations", "TNPDEC")
        End Sub
    End Class

    Public Class frmTranshipmentMovementPermitExplorer
        Inherits frmPermitExplorer

        Public Sub New()
            ' Same pattern: a caption, then the code that starts it.
            MyBase.New("TNPPMT - Transhipment/Movement Permits", "TNPPMT")
        End Sub
    End Class
End Namespace
