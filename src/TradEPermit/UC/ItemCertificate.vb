Namespace Global.TradEPermit.UC

    ''' <summary>The certificate details of an item (ttec_ted_item_certificate).</summary>
    Public Class ItemCertificate
        Inherits PermitRecord

        ''' <summary>
        ''' Built along with the certificate, so it is an empty list, never Nothing, until callers
        ''' add ItemCertificateDescription records. The property below exposes only this instance,
        ''' so callers fill it in place.
        ''' </summary>
        Private mobjItemDescriptions As New List(Of ItemCertificateDescription)
        ''' <summary>
        ''' Unlike the other item records here, this class declares no JobNumber, CRNumber, UserID
        ''' or ItemNumber of its own; only the ItemCertificateDescription children in this list
        ''' carry those properties.
        ''' </summary>
        Public ReadOnly Property ItemDescriptions() As List(Of ItemCertificateDescription)
            Get
                Return mobjItemDescriptions
            End Get
        End Property
        Private mstrCertificateHSCode As String
        Public Property CertificateHSCode() As String
            Get
                Return mstrCertificateHSCode
            End Get
            Set(ByVal Value As String)
                mstrCertificateHSCode = Value
            End Set
        End Property
        ''' <summary>
        ''' Stored as a whole Integer, so fractional percentages cannot be represented. The setter
        ''' takes any Integer, including negative values or values over 100, so any range check has
        ''' to be done by the caller.
        ''' </summary>
        Private mintContentPercent As Integer
        Public Property ContentPercent() As Integer
            Get
                Return mintContentPercent
            End Get
            Set(ByVal Value As Integer)
                mintContentPercent = Value
            End Set
        End Property
        ''' <summary>
        ''' Quantity and ItemCertificateUOM are set separately; nothing here checks that a quantity
        ''' has a unit or converts between units.
        ''' </summary>
        Private mdblItemCertificateQuantity As Double
        Public Property ItemCertificateQuantity() As Double
            Get
                Return mdblItemCertificateQuantity
            End Get
            Set(ByVal Value As Double)
                mdblItemCertificateQuantity = Value
            End Set
        End Property
        Private mstrItemCertificateUOM As String
        Public Property ItemCertificateUOM() As String
            Get
                Return mstrItemCertificateUOM
            End Get
            Set(ByVal Value As String)
                mstrItemCertificateUOM = Value
            End Set
        End Property
        ''' <summary>
        ''' Date is a value type, so an unset invoice date reads as Date.MinValue, not Nothing. Code
        ''' that treats this date as optional must compare it against that value.
        ''' </summary>
        Private mdteItemInvoiceDate As Date
        Public Property ItemInvoiceDate() As Date
            Get
                Return mdteItemInvoiceDate
            End Get
            Set(ByVal Value As Date)
                mdteItemInvoiceDate = Value
            End Set
        End Property
        Private mstrItemInvoiceNumber As String
        Public Property ItemInvoiceNumber() As String
            Get
                Return mstrItemInvoiceNumber
            End Get
            Set(ByVal Value As String)
                mstrItemInvoiceNumber = Value
            End Set
        End Property
        ''' <summary>
        ''' Like the quantities, this is binary floating point, so amounts such as 0.1 are
        ''' approximations; round before comparing or displaying totals.
        ''' </summary>
        Private mdblItemValue As Double
        Public Property ItemValue() As Double
            Get
                Return mdblItemValue
            End Get
            Set(ByVal Value As Double)
                mdblItemValue = Value
            End Set
        End Property
        ''' <summary>
        ''' Has the same default as ItemInvoiceDate, Date.MinValue until set. Nothing checks it
        ''' against any other date.
        ''' </summary>
        Private mdteManufacturingCostDate As Date
        Public Property ManufacturingCostDate() As Date
            Get
                Return mdteManufacturingCostDate
            End Get
            Set(ByVal Value As Date)
                mdteManufacturingCostDate = Value
            End Set
        End Property
        ''' <summary>
        ''' Three independent criterion strings; nothing requires them to be filled in order, and
        ''' all three may be Nothing at once.
        ''' </summary>
        Private mstrOriginCriterion1 As String
        Public Property OriginCriterion1() As String
            Get
                Return mstrOriginCriterion1
            End Get
            Set(ByVal Value As String)
                mstrOriginCriterion1 = Value
            End Set
        End Property
        Private mstrOriginCriterion2 As String
        Public Property OriginCriterion2() As String
            Get
                Return mstrOriginCriterion2
            End Get
            Set(ByVal Value As String)
                mstrOriginCriterion2 = Value
            End Set
        End Property
        Private mstrOriginCriterion3 As String
        Public Property OriginCriterion3() As String
            Get
                Return mstrOriginCriterion3
            End Get
            Set(ByVal Value As String)
                mstrOriginCriterion3 = Value
            End Set
        End Property
        Private mstrTextileCategoryCode As String
        Public Property TextileCategoryCode() As String
            Get
                Return mstrTextileCategoryCode
            End Get
            Set(ByVal Value As String)
                mstrTextileCategoryCode = Value
            End Set
        End Property
        ''' <summary>
        ''' The textile quota quantity and UOM are kept apart from ItemCertificateQuantity and
        ''' ItemCertificateUOM; setting one pair leaves the other untouched.
        ''' </summary>
        Private mdblTextileQuotaQuantity As Double
        Public Property TextileQuotaQuantity() As Double
            Get
                Return mdblTextileQuotaQuantity
            End Get
            Set(ByVal Value As Double)
                mdblTextileQuotaQuantity = Value
            End Set
        End Property
        Private mstrTextileQuotaUOM As String
        Public Property TextileQuotaUOM() As String
            Get
                Return mstrTextileQuotaUOM
            End Get
            Set(ByVal Value As String)
                mstrTextileQuotaUOM = Value
            End Set
        End Property
    End Class
End Namespace
