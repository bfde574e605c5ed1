Namespace Global.TradEPermit.UC
    ''' <summary>
    ''' Adds no members; both constructors pass straight through to Declaration's.
    ''' </summary>
    Public Class TranshipmentMovement
        Inherits Declaration

        Public Sub New()
        End Sub

        Public Sub New(ByVal strJobNumber As String, ByVal strCRNumber As String, ByVal strUserID As String)
            MyBase.New(strJobNumber, strCRNumber, strUserID)
        End Sub
    End Class
End Namespace
