Namespace Global.TradEPermit.UC

    ''' <summary>An update of an Outward declaration: the declaration as amended and the update part, saved under one job number.</summary>
    Public Class OutwardUpdate
        Inherits DeclarationRecord

        Public ReadOnly Property Outward As Outward
        Public ReadOnly Property OutwardUpdate As New DeclarationUpdate

        Public Sub New()
            Outward = New Outward()
        End Sub

        Public Sub New(ByVal strJobNumber As String, ByVal strCRNumber As String, ByVal strUserID As String)
            MyBase.New(strJobNumber, strCRNumber, strUserID)
            Outward = New Outward(strJobNumber, strCRNumber, strUserID)
        End Sub
    End Class
End Namespace
