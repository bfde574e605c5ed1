Namespace Global.TradEPermit.UC

    ''' <summary>An update of an Outward declaration: the declaration as amended and the update part, saved under one job number.</summary>
    Public Class OutwardUpdate
        Inherits DeclarationRecord

        Private mobjOutward As Outward
        Public ReadOnly Property Outward() As Outward
            Get
                Return mobjOutward
            End Get
        End Property
        Private mobjOutwardUpdate As New DeclarationUpdate
        Public ReadOnly Property OutwardUpdate() As DeclarationUpdate
            Get
                Return mobjOutwardUpdate
            End Get
        End Property

        Public Sub New()
            mobjOutward = New Outward()
        End Sub

        Public Sub New(ByVal strJobNumber As String, ByVal strCRNumber As String, ByVal strUserID As String)
            MyBase.New(strJobNumber, strCRNumber, strUserID)
            mobjOutward = New Outward(strJobNumber, strCRNumber, strUserID)
        End Sub
    End Class
End Namespace
