Namespace Global.TradEPermit.UC

    ''' <summary>
    ''' Holds one invoice of a declaration as independent read/write properties over PermitRecord;
    ''' charges come in groups of amount, currency code, exchange rate and percent, and nothing here
    ''' converts, totals or cross-checks them.
    ''' </summary>
    Public Class Invoice
        Inherits PermitRecord

        Private mstrCRNumber As String
        Public Property CRNumber() As String
            Get
                Return mstrCRNumber
            End Get
            Set(ByVal Value As String)
                mstrCRNumber = Value
            End Set
        End Property
        ''' <summary>
        ''' Freight group: amount, currency code, exchange rate and percent are four separate slots;
        ''' setting the amount does not touch the rate or percent, and no rule here chooses between
        ''' amount and percent.
        ''' </summary>
        Private mdblFreightChargeAmount As Double
        Public Property FreightChargeAmount() As Double
            Get
                Return mdblFreightChargeAmount
            End Get
            Set(ByVal Value As Double)
                mdblFreightChargeAmount = Value
            End Set
        End Property
        ''' <summary>
        ''' The currency code is a free String with no length or case check, so codes that differ
        ''' only in case are stored as different values.
        ''' </summary>
        Private mstrFreightChargeCurrencyCode As String
        Public Property FreightChargeCurrencyCode() As String
            Get
                Return mstrFreightChargeCurrencyCode
            End Get
            Set(ByVal Value As String)
                mstrFreightChargeCurrencyCode = Value
            End Set
        End Property
        Private mdblFreightChargeExchangeRate As Double
        ''' <summary>
        ''' Doubles default to 0.0, so an unset exchange rate reads as 0 rather than 1; multiplying
        ''' by it gives 0, and dividing by it gives Infinity, because Double arithmetic raises no
        ''' exception.
        ''' </summary>
        Public Property FreightChargeExchangeRate() As Double
            Get
                Return mdblFreightChargeExchangeRate
            End Get
            Set(ByVal Value As Double)
                mdblFreightChargeExchangeRate = Value
            End Set
        End Property
        ''' <summary>
        ''' Percent is a Double, so a fractional value such as 2.5 is kept exactly as assigned, and
        ''' no range such as 0 to 100 is enforced.
        ''' </summary>
        Private mdblFreightChargePercent As Double
        Public Property FreightChargePercent() As Double
            Get
                Return mdblFreightChargePercent
            End Get
            Set(ByVal Value As Double)
                mdblFreightChargePercent = Value
            End Set
        End Property
        ''' <summary>
        ''' The insurance group is laid out the same way as freight, and each of its four values is
        ''' stored as given.
        ''' </summary>
        Private mdblInsuranceChargeAmount As Double
        Public Property InsuranceChargeAmount() As Double
            Get
                Return mdblInsuranceChargeAmount
            End Get
            Set(ByVal Value As Double)
                mdblInsuranceChargeAmount = Value
            End Set
        End Property
        Private mstrInsuranceChargeCurrencyCode As String
        Public Property InsuranceChargeCurrencyCode() As String
            Get
                Return mstrInsuranceChargeCurrencyCode
            End Get
            Set(ByVal Value As String)
                mstrInsuranceChargeCurrencyCode = Value
            End Set
        End Property
        Private mdblInsuranceChargeExchangeRate As Double
        Public Property InsuranceChargeExchangeRate() As Double
            Get
                Return mdblInsuranceChargeExchangeRate
            End Get
            Set(ByVal Value As Double)
                mdblInsuranceChargeExchangeRate = Value
            End Set
        End Property
        Private mdblInsuranceChargePercent As Double
        Public Property InsuranceChargePercent() As Double
            Get
                Return mdblInsuranceChargePercent
            End Get
            Set(ByVal Value As Double)
                mdblInsuranceChargePercent = Value
            End Set
        End Property
        ''' <summary>
        ''' An unset Date field holds Date.MinValue, not Nothing, so the only way to tell an unset
        ''' invoice date is to compare it with that value.
        ''' </summary>
        Private mdteInvoiceDate As Date
        Public Property InvoiceDate() As Date
            Get
                Return mdteInvoiceDate
            End Get
            Set(ByVal Value As Date)
                mdteInvoiceDate = Value
            End Set
        End Property
        ''' <summary>
        ''' Stored as a String, so leading zeros and letters survive; nothing here checks it against
        ''' the ItemInvoiceNumber held on Item.
        ''' </summary>
        Private mstrInvoiceNumber As String
        Public Property InvoiceNumber() As String
            Get
                Return mstrInvoiceNumber
            End Get
            Set(ByVal Value As String)
                mstrInvoiceNumber = Value
            End Set
        End Property
        Private mstrJobNumber As String
        Public Property JobNumber() As String
            Get
                Return mstrJobNumber
            End Get
            Set(ByVal Value As String)
                mstrJobNumber = Value
            End Set
        End Property
        ''' <summary>
        ''' Other taxable charges follow the same amount, currency, rate and percent pattern as
        ''' freight and insurance.
        ''' </summary>
        Private mdblOtherTaxableChargeAmount As Double
        Public Property OtherTaxableChargeAmount() As Double
            Get
                Return mdblOtherTaxableChargeAmount
            End Get
            Set(ByVal Value As Double)
                mdblOtherTaxableChargeAmount = Value
            End Set
        End Property
        Private mstrOtherTaxableChargeCurrencyCode As String
        Public Property OtherTaxableChargeCurrencyCode() As String
            Get
                Return mstrOtherTaxableChargeCurrencyCode
            End Get
            Set(ByVal Value As String)
                mstrOtherTaxableChargeCurrencyCode = Value
            End Set
        End Property
        Private mdblOtherTaxableChargeExchangeRate As Double
        Public Property OtherTaxableChargeExchangeRate() As Double
            Get
                Return mdblOtherTaxableChargeExchangeRate
            End Get
            Set(ByVal Value As Double)
                mdblOtherTaxableChargeExchangeRate = Value
            End Set
        End Property
        Private mdblOtherTaxableChargePercent As Double
        Public Property OtherTaxableChargePercent() As Double
            Get
                Return mdblOtherTaxableChargePercent
            End Get
            Set(ByVal Value As Double)
                mdblOtherTaxableChargePercent = Value
            End Set
        End Property
        ''' <summary>
        ''' Defaults to 0 like every Integer property; no uniqueness or ordering across invoices is
        ''' enforced here.
        ''' </summary>
        Private mintSequenceNumber As Integer
        Public Property SequenceNumber() As Integer
            Get
                Return mintSequenceNumber
            End Get
            Set(ByVal Value As Integer)
                mintSequenceNumber = Value
            End Set
        End Property
        ''' <summary>
        ''' The supplier code and two name lines are held separately; a name split across Name1 and
        ''' Name2 is kept as two strings, with no joining or length check here.
        ''' </summary>
        Private mstrSupplierManufacturerCode As String
        Public Property SupplierManufacturerCode() As String
            Get
                Return mstrSupplierManufacturerCode
            End Get
            Set(ByVal Value As String)
                mstrSupplierManufacturerCode = Value
            End Set
        End Property
        Private mstrSupplierManufacturerName1 As String
        Public Property SupplierManufacturerName1() As String
            Get
                Return mstrSupplierManufacturerName1
            End Get
            Set(ByVal Value As String)
                mstrSupplierManufacturerName1 = Value
            End Set
        End Property
        Private mstrSupplierManufacturerName2 As String
        Public Property SupplierManufacturerName2() As String
            Get
                Return mstrSupplierManufacturerName2
            End Get
            Set(ByVal Value As String)
                mstrSupplierManufacturerName2 = Value
            End Set
        End Property
        ''' <summary>
        ''' The total is stored, not derived: changing a charge does not change it, so any agreement
        ''' between the two is up to the code that assigns them.
        ''' </summary>
        Private mdblTotalInvoiceAmount As Double
        Public Property TotalInvoiceAmount() As Double
            Get
                Return mdblTotalInvoiceAmount
            End Get
            Set(ByVal Value As Double)
                mdblTotalInvoiceAmount = Value
            End Set
        End Property
        ''' <summary>
        ''' The currency of the total is independent of the charge currencies, and mixed codes are
        ''' accepted.
        ''' </summary>
        Private mstrTotalInvoiceCurrencyCode As String
        Public Property TotalInvoiceCurrencyCode() As String
            Get
                Return mstrTotalInvoiceCurrencyCode
            End Get
            Set(ByVal Value As String)
                mstrTotalInvoiceCurrencyCode = Value
            End Set
        End Property
        ''' <summary>
        ''' Held as a Double like the amounts, so 0.1 is a binary approximation; 0.1 + 0.2 evaluates
        ''' to 0.30000000000000004, so comparing computed totals needs rounding or a tolerance.
        ''' </summary>
        Private mdblTotalInvoiceExchangeRate As Double
        Public Property TotalInvoiceExchangeRate() As Double
            Get
                Return mdblTotalInvoiceExchangeRate
            End Get
            Set(ByVal Value As Double)
                mdblTotalInvoiceExchangeRate = Value
            End Set
        End Property
        ''' <summary>
        ''' Kept as a free string; no list of allowed term types is checked here.
        ''' </summary>
        Private mstrUnitPriceTermType As String
        Public Property UnitPriceTermType() As String
            Get
                Return mstrUnitPriceTermType
            End Get
            Set(ByVal Value As String)
                mstrUnitPriceTermType = Value
            End Set
        End Property
        ''' <summary>
        ''' UserID, JobNumber and CRNumber are plain fields on this record and stay Nothing until
        ''' assigned.
        ''' </summary>
        Private mstrUserID As String
        Public Property UserID() As String
            Get
                Return mstrUserID
            End Get
            Set(ByVal Value As String)
                mstrUserID = Value
            End Set
        End Property
    End Class
End Namespace
