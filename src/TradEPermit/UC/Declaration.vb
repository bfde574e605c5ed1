Namespace Global.TradEPermit.UC

    ''' <summary>
    ''' The parts of a TradeNet declaration, common to the five kinds (each kind fills the parts its message has).
    ''' Save writes the whole graph to the ttec_ted_* tables under job number, CR number and user ID; LoadRecord reads it back.
    ''' </summary>
    Public MustInherit Class Declaration
        Inherits DeclarationRecord

        ''' <summary>
        ''' Every part is created together with the declaration and exposed read-only, so these
        ''' properties never return Nothing. A kind that does not use a part still carries an empty
        ''' one.
        ''' </summary>
        Private mobjTradeNetMessage As New TradeNetMessage
        Public ReadOnly Property TradeNetMessage() As TradeNetMessage
            Get
                Return mobjTradeNetMessage
            End Get
        End Property
        Private mobjHeader As New Header
        Public ReadOnly Property Header() As Header
            Get
                Return mobjHeader
            End Get
        End Property
        Private mobjCargo As New Cargo
        Public ReadOnly Property Cargo() As Cargo
            Get
                Return mobjCargo
            End Get
        End Property
        Private mobjCertificate As New Certificate
        Public ReadOnly Property Certificate() As Certificate
            Get
                Return mobjCertificate
            End Get
        End Property
        Private mobjSummary As New Summary
        Public ReadOnly Property Summary() As Summary
            Get
                Return mobjSummary
            End Get
        End Property
        ''' <summary>
        ''' All the lists start empty. The properties have no setters, so callers fill the lists in
        ''' place rather than assigning new ones.
        ''' </summary>
        Private mobjHeaderRemarks As New List(Of HeaderRemarks)
        Public ReadOnly Property HeaderRemarks() As List(Of HeaderRemarks)
            Get
                Return mobjHeaderRemarks
            End Get
        End Property
        Private mobjHeaderCustomsProcedureCodes As New List(Of HeaderCustomsProcedureCode)
        Public ReadOnly Property HeaderCustomsProcedureCodes() As List(Of HeaderCustomsProcedureCode)
            Get
                Return mobjHeaderCustomsProcedureCodes
            End Get
        End Property
        Private mobjCargoTransportEquipments As New List(Of CargoTransportEquipment)
        Public ReadOnly Property CargoTransportEquipments() As List(Of CargoTransportEquipment)
            Get
                Return mobjCargoTransportEquipments
            End Get
        End Property
        Private mobjTransports As New List(Of Transport)
        Public ReadOnly Property Transports() As List(Of Transport)
            Get
                Return mobjTransports
            End Get
        End Property
        Private mobjParties As New List(Of Party)
        Public ReadOnly Property Parties() As List(Of Party)
            Get
                Return mobjParties
            End Get
        End Property
        Private mobjLicences As New List(Of Licence)
        Public ReadOnly Property Licences() As List(Of Licence)
            Get
                Return mobjLicences
            End Get
        End Property
        Private mobjSupportingDocRefs As New List(Of SupportingDocRef)
        Public ReadOnly Property SupportingDocRefs() As List(Of SupportingDocRef)
            Get
                Return mobjSupportingDocRefs
            End Get
        End Property
        Private mobjInvoices As New List(Of Invoice)
        Public ReadOnly Property Invoices() As List(Of Invoice)
            Get
                Return mobjInvoices
            End Get
        End Property
        Private mobjItems As New List(Of Item)
        Public ReadOnly Property Items() As List(Of Item)
            Get
                Return mobjItems
            End Get
        End Property

        ''' <summary>
        ''' Parameterless: TradeNetMessage's identity fields and DateCreated stay at their defaults,
        ''' because only the three-argument constructor sets them.
        ''' </summary>
        Protected Sub New()
        End Sub

        ''' <summary>
        ''' In VB, field initializers run after the base constructor call and before the lines that
        ''' follow it. That is why mobjTradeNetMessage already exists when it is written below.
        ''' </summary>
        Protected Sub New(ByVal strJobNumber As String, ByVal strCRNumber As String, ByVal strUserID As String)
            MyBase.New(strJobNumber, strCRNumber, strUserID)
            ' Of the parts, only TradeNetMessage gets the identity here. Child rows such as
            ' CargoTransportEquipment keep their own JobNumber, CRNumber and UserID fields, which
            ' stay unset until filled.
            TradeNetMessage.JobNumber = strJobNumber
            TradeNetMessage.CRNumber = strCRNumber
            TradeNetMessage.UserID = strUserID
            ' Now is local machine time, including the time of day. It is taken once, when the
            ' declaration object is built, and is not refreshed later.
            TradeNetMessage.DateCreated = Now
        End Sub
    End Class
End Namespace
