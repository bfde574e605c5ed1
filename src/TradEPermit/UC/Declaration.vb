Namespace Global.TradEPermit.UC

    ''' <summary>
    ''' The parts of a TradeNet declaration, common to the five kinds (each kind fills the parts its message has).
    ''' Save writes the whole graph to the ttec_ted_* tables under job number, CR number and user ID; LoadRecord reads it back.
    ''' </summary>
    Public MustInherit Class Declaration
        Inherits DeclarationRecord

        Public ReadOnly Property TradeNetMessage As New TradeNetMessage
        Public ReadOnly Property Header As New Header
        Public ReadOnly Property Cargo As New Cargo
        Public ReadOnly Property Certificate As New Certificate
        Public ReadOnly Property Summary As New Summary
        Public ReadOnly Property HeaderRemarks As New List(Of HeaderRemarks)
        Public ReadOnly Property HeaderCustomsProcedureCodes As New List(Of HeaderCustomsProcedureCode)
        Public ReadOnly Property CargoTransportEquipments As New List(Of CargoTransportEquipment)
        Public ReadOnly Property Transports As New List(Of Transport)
        Public ReadOnly Property Parties As New List(Of Party)
        Public ReadOnly Property Licences As New List(Of Licence)
        Public ReadOnly Property SupportingDocRefs As New List(Of SupportingDocRef)
        Public ReadOnly Property Invoices As New List(Of Invoice)
        Public ReadOnly Property Items As New List(Of Item)

        Protected Sub New()
        End Sub

        Protected Sub New(ByVal strJobNumber As String, ByVal strCRNumber As String, ByVal strUserID As String)
            MyBase.New(strJobNumber, strCRNumber, strUserID)
            TradeNetMessage.JobNumber = strJobNumber
            TradeNetMessage.CRNumber = strCRNumber
            TradeNetMessage.UserID = strUserID
            TradeNetMessage.DateCreated = Now
        End Sub
    End Class
End Namespace
