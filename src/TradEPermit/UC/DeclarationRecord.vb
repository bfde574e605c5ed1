Namespace Global.TradEPermit.UC

    ''' <summary>
    ''' A permit record saved and loaded as a whole (a declaration, or an update of one): Save writes the graph under
    ''' job number, CR number and user ID; LoadRecord reads it back.
    ''' </summary>
    Public MustInherit Class DeclarationRecord
        Inherits PermitRecord

        Protected Sub New()
        End Sub

        Protected Sub New(ByVal strJobNumber As String, ByVal strCRNumber As String, ByVal strUserID As String)
            MyBase.New(strJobNumber, strCRNumber, strUserID)
        End Sub

        Public Sub Save()
            SaveRecord()
        End Sub

        ''' <summary>Loads the record stored under job number, CR number and user ID (the message type is the stored one).</summary>
        Public Sub LoadRecord(ByVal strJobNumber As String, ByVal strCRNumber As String, ByVal strUserID As String, ByVal strMessageType As String)
            LoadGraph(strJobNumber, strCRNumber, strUserID)
        End Sub
    End Class
End Namespace
