Namespace Global.TradEPermit.UC

    ''' <summary>
    ''' Holds one goods line of a declaration: its own scalar values as read/write properties, plus
    ''' a certificate object created with it and three lists for CASC products, descriptions, and
    ''' marks and numbers. Nothing here validates, derives or cross-checks values; quantities, rates
    ''' and amounts sit side by side, and any arithmetic between them happens outside this class.
    ''' ChildKeyColumn is its one override of PermitRecord and names the column this record reports
    ''' as its child key.
    ''' </summary>
    Public Class Item
        Inherits PermitRecord

        ''' <summary>
        ''' Created with the item and exposed read-only, so ItemCertificate is never Nothing and
        ''' callers fill in the existing object rather than assigning a new one.
        ''' </summary>
        Private mobjItemCertificate As New ItemCertificate
        Public ReadOnly Property ItemCertificate() As ItemCertificate
            Get
                Return mobjItemCertificate
            End Get
        End Property
        ''' <summary>
        ''' Each list is created empty with the item and returned by reference: callers add, remove
        ''' and clear entries on this same list, and the property itself can't be set to a different
        ''' list or to Nothing.
        ''' </summary>
        Private mobjItemCASCProducts As New List(Of ItemCASCProduct)
        Public ReadOnly Property ItemCASCProducts() As List(Of ItemCASCProduct)
            Get
                Return mobjItemCASCProducts
            End Get
        End Property
        ''' <summary>
        ''' An empty list means the item has no description rows; entries stay in insertion order,
        ''' and nothing here sorts or renumbers them.
        ''' </summary>
        Private mobjItemDescriptions As New List(Of ItemDescription)
        Public ReadOnly Property ItemDescriptions() As List(Of ItemDescription)
            Get
                Return mobjItemDescriptions
            End Get
        End Property
        ''' <summary>
        ''' Same ownership as the other lists: one instance per item, shared by every caller that
        ''' reads the property, so a change made through one reference is seen through all of them.
        ''' </summary>
        Private mobjItemMarksAndNumbers As New List(Of ItemMarksAndNumbers)
        Public ReadOnly Property ItemMarksAndNumbers() As List(Of ItemMarksAndNumbers)
            Get
                Return mobjItemMarksAndNumbers
            End Get
        End Property
        ''' <summary>
        ''' Stored as a Double with no range check; nothing here fixes whether a given strength is
        ''' entered as 40 or as 0.4.
        ''' </summary>
        Private mdblAlcoholPercentQuantity As Double
        Public Property AlcoholPercentQuantity() As Double
            Get
                Return mdblAlcoholPercentQuantity
            End Get
            Set(ByVal Value As Double)
                mdblAlcoholPercentQuantity = Value
            End Set
        End Property
        Private mstrBrandName As String
        Public Property BrandName() As String
            Get
                Return mstrBrandName
            End Get
            Set(ByVal Value As String)
                mstrBrandName = Value
            End Set
        End Property
        ''' <summary>
        ''' A stored Double, not computed from the unit price, quantity or charges on this item;
        ''' whatever the caller assigns is returned unchanged.
        ''' </summary>
        Private mdblCIFFOBAmount As Double
        Public Property CIFFOBAmount() As Double
            Get
                Return mdblCIFFOBAmount
            End Get
            Set(ByVal Value As Double)
                mdblCIFFOBAmount = Value
            End Set
        End Property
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
        ''' Country of origin is a free string; no list of countries is checked here.
        ''' </summary>
        Private mstrCountryOrigin As String
        Public Property CountryOrigin() As String
            Get
                Return mstrCountryOrigin
            End Get
            Set(ByVal Value As String)
                mstrCountryOrigin = Value
            End Set
        End Property
        ''' <summary>
        ''' Current and previous lot numbers are separate strings; setting one does not move the old
        ''' value into the other.
        ''' </summary>
        Private mstrCurrentLotNumber As String
        Public Property CurrentLotNumber() As String
            Get
                Return mstrCurrentLotNumber
            End Get
            Set(ByVal Value As String)
                mstrCurrentLotNumber = Value
            End Set
        End Property
        ''' <summary>
        ''' Customs duty has an amount, a UOM string and a rate value, plus a refund amount; each is
        ''' independent, so changing the rate does not update the amount.
        ''' </summary>
        Private mdblCustomsDutyRateAmount As Double
        Public Property CustomsDutyRateAmount() As Double
            Get
                Return mdblCustomsDutyRateAmount
            End Get
            Set(ByVal Value As Double)
                mdblCustomsDutyRateAmount = Value
            End Set
        End Property
        Private mstrCustomsDutyRateUOM As String
        Public Property CustomsDutyRateUOM() As String
            Get
                Return mstrCustomsDutyRateUOM
            End Get
            Set(ByVal Value As String)
                mstrCustomsDutyRateUOM = Value
            End Set
        End Property
        Private mdblCustomsDutyRateValue As Double
        Public Property CustomsDutyRateValue() As Double
            Get
                Return mdblCustomsDutyRateValue
            End Get
            Set(ByVal Value As Double)
                mdblCustomsDutyRateValue = Value
            End Set
        End Property
        ''' <summary>
        ''' Refund amounts default to 0.0, the same as an explicit zero refund, so an unset refund
        ''' and a zero refund can't be told apart.
        ''' </summary>
        Private mdblCustomsDutyRefundAmount As Double
        Public Property CustomsDutyRefundAmount() As Double
            Get
                Return mdblCustomsDutyRefundAmount
            End Get
            Set(ByVal Value As Double)
                mdblCustomsDutyRefundAmount = Value
            End Set
        End Property
        ''' <summary>
        ''' A free string rather than a Boolean, so any text is accepted, and an unset indicator is
        ''' Nothing, which differs from an empty string.
        ''' </summary>
        Private mstrDangerousGoodsIndicator As String
        Public Property DangerousGoodsIndicator() As String
            Get
                Return mstrDangerousGoodsIndicator
            End Get
            Set(ByVal Value As String)
                mstrDangerousGoodsIndicator = Value
            End Set
        End Property
        ''' <summary>
        ''' The dutiable quantity and its UOM are stored apart from TotalDutiableQuantity; nothing
        ''' here sums item quantities into the total or checks that the UOMs match.
        ''' </summary>
        Private mdblDutiableQuantity As Double
        Public Property DutiableQuantity() As Double
            Get
                Return mdblDutiableQuantity
            End Get
            Set(ByVal Value As Double)
                mdblDutiableQuantity = Value
            End Set
        End Property
        Private mstrDutiableUOM As String
        Public Property DutiableUOM() As String
            Get
                Return mstrDutiableUOM
            End Get
            Set(ByVal Value As String)
                mstrDutiableUOM = Value
            End Set
        End Property
        ''' <summary>
        ''' The engine capacity code string and Double value are held separately, and neither is
        ''' derived from the other.
        ''' </summary>
        Private mstrEngineCapacityCode As String
        Public Property EngineCapacityCode() As String
            Get
                Return mstrEngineCapacityCode
            End Get
            Set(ByVal Value As String)
                mstrEngineCapacityCode = Value
            End Set
        End Property
        Private mdblEngineCapacityValue As Double
        Public Property EngineCapacityValue() As Double
            Get
                Return mdblEngineCapacityValue
            End Get
            Set(ByVal Value As Double)
                mdblEngineCapacityValue = Value
            End Set
        End Property
        ''' <summary>
        ''' Excise duty mirrors the customs duty layout: amount, UOM, rate value and refund amount,
        ''' each a plain slot defaulting to 0.0 or Nothing.
        ''' </summary>
        Private mdblExciseDutyRateAmount As Double
        Public Property ExciseDutyRateAmount() As Double
            Get
                Return mdblExciseDutyRateAmount
            End Get
            Set(ByVal Value As Double)
                mdblExciseDutyRateAmount = Value
            End Set
        End Property
        Private mstrExciseDutyRateUOM As String
        Public Property ExciseDutyRateUOM() As String
            Get
                Return mstrExciseDutyRateUOM
            End Get
            Set(ByVal Value As String)
                mstrExciseDutyRateUOM = Value
            End Set
        End Property
        Private mdblExciseDutyRateValue As Double
        Public Property ExciseDutyRateValue() As Double
            Get
                Return mdblExciseDutyRateValue
            End Get
            Set(ByVal Value As Double)
                mdblExciseDutyRateValue = Value
            End Set
        End Property
        Private mdblExciseDutyRefundAmount As Double
        Public Property ExciseDutyRefundAmount() As Double
            Get
                Return mdblExciseDutyRefundAmount
            End Get
            Set(ByVal Value As Double)
                mdblExciseDutyRefundAmount = Value
            End Set
        End Property
        ''' <summary>
        ''' Stored, not computed from GoodsServicesTaxPercent or any other value on this item;
        ''' changing the percent leaves the amount as it was.
        ''' </summary>
        Private mdblGoodsServicesTaxAmount As Double
        Public Property GoodsServicesTaxAmount() As Double
            Get
                Return mdblGoodsServicesTaxAmount
            End Get
            Set(ByVal Value As Double)
                mdblGoodsServicesTaxAmount = Value
            End Set
        End Property
        ''' <summary>
        ''' An Integer, unlike the Double percents on Invoice, so only whole percentages fit: 7 can
        ''' be held, but a fractional rate such as 7.5 cannot be represented.
        ''' </summary>
        Private mintGoodsServicesTaxPercent As Integer
        Public Property GoodsServicesTaxPercent() As Integer
            Get
                Return mintGoodsServicesTaxPercent
            End Get
            Set(ByVal Value As Integer)
                mintGoodsServicesTaxPercent = Value
            End Set
        End Property
        Private mdblGoodsServicesTaxRefundAmount As Double
        Public Property GoodsServicesTaxRefundAmount() As Double
            Get
                Return mdblGoodsServicesTaxRefundAmount
            End Get
            Set(ByVal Value As Double)
                mdblGoodsServicesTaxRefundAmount = Value
            End Set
        End Property
        ''' <summary>
        ''' A free string, so leading zeros are kept because the value is not stored as a number,
        ''' and no format or length check is applied.
        ''' </summary>
        Private mstrHSCode As String
        Public Property HSCode() As String
            Get
                Return mstrHSCode
            End Get
            Set(ByVal Value As String)
                mstrHSCode = Value
            End Set
        End Property
        ''' <summary>
        ''' The in and out transport reference numbers are four independent strings; as far as this
        ''' class is concerned, an item may carry either pair, both or neither.
        ''' </summary>
        Private mstrInHAWBHUCRHBLNumber As String
        Public Property InHAWBHUCRHBLNumber() As String
            Get
                Return mstrInHAWBHUCRHBLNumber
            End Get
            Set(ByVal Value As String)
                mstrInHAWBHUCRHBLNumber = Value
            End Set
        End Property
        Private mstrInMAWBOUCROBLNumber As String
        Public Property InMAWBOUCROBLNumber() As String
            Get
                Return mstrInMAWBOUCROBLNumber
            End Get
            Set(ByVal Value As String)
                mstrInMAWBOUCROBLNumber = Value
            End Set
        End Property
        ''' <summary>
        ''' Each pack level (in, inmost, inner, outer) pairs an Integer quantity with a UOM string;
        ''' the quantities are whole numbers, so 2.5 packs can't be stored, and nothing here checks
        ''' that the levels nest or multiply out.
        ''' </summary>
        Private mintInPackQuantity As Integer
        Public Property InPackQuantity() As Integer
            Get
                Return mintInPackQuantity
            End Get
            Set(ByVal Value As Integer)
                mintInPackQuantity = Value
            End Set
        End Property
        Private mstrInPackUOM As String
        Public Property InPackUOM() As String
            Get
                Return mstrInPackUOM
            End Get
            Set(ByVal Value As String)
                mstrInPackUOM = Value
            End Set
        End Property
        Private mintInmostPackQuantity As Integer
        Public Property InmostPackQuantity() As Integer
            Get
                Return mintInmostPackQuantity
            End Get
            Set(ByVal Value As Integer)
                mintInmostPackQuantity = Value
            End Set
        End Property
        Private mstrInmostPackUOM As String
        Public Property InmostPackUOM() As String
            Get
                Return mstrInmostPackUOM
            End Get
            Set(ByVal Value As String)
                mstrInmostPackUOM = Value
            End Set
        End Property
        Private mintInnerPackQuantity As Integer
        Public Property InnerPackQuantity() As Integer
            Get
                Return mintInnerPackQuantity
            End Get
            Set(ByVal Value As Integer)
                mintInnerPackQuantity = Value
            End Set
        End Property
        Private mstrInnerPackUOM As String
        Public Property InnerPackUOM() As String
            Get
                Return mstrInnerPackUOM
            End Get
            Set(ByVal Value As String)
                mstrInnerPackUOM = Value
            End Set
        End Property
        ''' <summary>
        ''' The item is linked to an invoice only by this string; it holds no reference to an
        ''' Invoice object, and nothing checks that a matching InvoiceNumber exists.
        ''' </summary>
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
        ''' Item quantity is a Double, unlike the Integer pack quantities, so fractional amounts
        ''' such as 2.5 are kept.
        ''' </summary>
        Private mdblItemQuantity As Double
        Public Property ItemQuantity() As Double
            Get
                Return mdblItemQuantity
            End Get
            Set(ByVal Value As Double)
                mdblItemQuantity = Value
            End Set
        End Property
        Private mstrItemUOM As String
        Public Property ItemUOM() As String
            Get
                Return mstrItemUOM
            End Get
            Set(ByVal Value As String)
                mstrItemUOM = Value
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
        ''' Stored as given, with no currency field of its own here.
        ''' </summary>
        Private mdblLastSellingPriceAmount As Double
        Public Property LastSellingPriceAmount() As Double
            Get
                Return mdblLastSellingPriceAmount
            End Get
            Set(ByVal Value As Double)
                mdblLastSellingPriceAmount = Value
            End Set
        End Property
        ''' <summary>
        ''' Marking and ModelDescription are single strings held apart from the ItemMarksAndNumbers
        ''' and ItemDescriptions lists, and nothing here keeps them in step.
        ''' </summary>
        Private mstrMarking As String
        Public Property Marking() As String
            Get
                Return mstrMarking
            End Get
            Set(ByVal Value As String)
                mstrMarking = Value
            End Set
        End Property
        Private mstrModelDescription As String
        Public Property ModelDescription() As String
            Get
                Return mstrModelDescription
            End Get
            Set(ByVal Value As String)
                mstrModelDescription = Value
            End Set
        End Property
        ''' <summary>
        ''' The optional charge follows the amount, currency code and exchange rate pattern but has
        ''' no percent field, unlike the Invoice charges.
        ''' </summary>
        Private mdblOptionalItemChargeAmount As Double
        Public Property OptionalItemChargeAmount() As Double
            Get
                Return mdblOptionalItemChargeAmount
            End Get
            Set(ByVal Value As Double)
                mdblOptionalItemChargeAmount = Value
            End Set
        End Property
        Private mstrOptionalItemChargeCurrencyCode As String
        Public Property OptionalItemChargeCurrencyCode() As String
            Get
                Return mstrOptionalItemChargeCurrencyCode
            End Get
            Set(ByVal Value As String)
                mstrOptionalItemChargeCurrencyCode = Value
            End Set
        End Property
        Private mdblOptionalItemChargeExchangeRate As Double
        Public Property OptionalItemChargeExchangeRate() As Double
            Get
                Return mdblOptionalItemChargeExchangeRate
            End Get
            Set(ByVal Value As Double)
                mdblOptionalItemChargeExchangeRate = Value
            End Set
        End Property
        ''' <summary>
        ''' When unset, this holds Date.MinValue rather than Nothing, so code that handles a missing
        ''' date has to compare with that value.
        ''' </summary>
        Private mdteOriginalRegistrationDate As Date
        Public Property OriginalRegistrationDate() As Date
            Get
                Return mdteOriginalRegistrationDate
            End Get
            Set(ByVal Value As Date)
                mdteOriginalRegistrationDate = Value
            End Set
        End Property
        ''' <summary>
        ''' Other tax follows the duty layout: amount, UOM, rate value and refund, each independent
        ''' and defaulting to 0.0 or Nothing.
        ''' </summary>
        Private mdblOtherTaxAmount As Double
        Public Property OtherTaxAmount() As Double
            Get
                Return mdblOtherTaxAmount
            End Get
            Set(ByVal Value As Double)
                mdblOtherTaxAmount = Value
            End Set
        End Property
        Private mstrOtherTaxRateUOM As String
        Public Property OtherTaxRateUOM() As String
            Get
                Return mstrOtherTaxRateUOM
            End Get
            Set(ByVal Value As String)
                mstrOtherTaxRateUOM = Value
            End Set
        End Property
        Private mdblOtherTaxRateValue As Double
        Public Property OtherTaxRateValue() As Double
            Get
                Return mdblOtherTaxRateValue
            End Get
            Set(ByVal Value As Double)
                mdblOtherTaxRateValue = Value
            End Set
        End Property
        Private mdblOtherTaxRefundAmount As Double
        Public Property OtherTaxRefundAmount() As Double
            Get
                Return mdblOtherTaxRefundAmount
            End Get
            Set(ByVal Value As Double)
                mdblOtherTaxRefundAmount = Value
            End Set
        End Property
        Private mstrOutHAWBHUCRHBLNumber As String
        Public Property OutHAWBHUCRHBLNumber() As String
            Get
                Return mstrOutHAWBHUCRHBLNumber
            End Get
            Set(ByVal Value As String)
                mstrOutHAWBHUCRHBLNumber = Value
            End Set
        End Property
        Private mstrOutMAWBOUCROBLNumber As String
        Public Property OutMAWBOUCROBLNumber() As String
            Get
                Return mstrOutMAWBOUCROBLNumber
            End Get
            Set(ByVal Value As String)
                mstrOutMAWBOUCROBLNumber = Value
            End Set
        End Property
        Private mintOuterPackQuantity As Integer
        Public Property OuterPackQuantity() As Integer
            Get
                Return mintOuterPackQuantity
            End Get
            Set(ByVal Value As Integer)
                mintOuterPackQuantity = Value
            End Set
        End Property
        Private mstrOuterPackUOM As String
        Public Property OuterPackUOM() As String
            Get
                Return mstrOuterPackUOM
            End Get
            Set(ByVal Value As String)
                mstrOuterPackUOM = Value
            End Set
        End Property
        ''' <summary>
        ''' A free string; no list of allowed codes is checked here.
        ''' </summary>
        Private mstrPreferentialCode As String
        Public Property PreferentialCode() As String
            Get
                Return mstrPreferentialCode
            End Get
            Set(ByVal Value As String)
                mstrPreferentialCode = Value
            End Set
        End Property
        Private mstrPreviousLotNumber As String
        Public Property PreviousLotNumber() As String
            Get
                Return mstrPreviousLotNumber
            End Get
            Set(ByVal Value As String)
                mstrPreviousLotNumber = Value
            End Set
        End Property
        ''' <summary>
        ''' Defaults to 0; nothing here keeps sequence numbers unique or contiguous across items of
        ''' the same job.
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
        ''' A stored total, not the sum of DutiableQuantity over items; whatever is assigned is
        ''' returned unchanged.
        ''' </summary>
        Private mdblTotalDutiableQuantity As Double
        Public Property TotalDutiableQuantity() As Double
            Get
                Return mdblTotalDutiableQuantity
            End Get
            Set(ByVal Value As Double)
                mdblTotalDutiableQuantity = Value
            End Set
        End Property
        Private mstrTotalDutiableUOM As String
        Public Property TotalDutiableUOM() As String
            Get
                Return mstrTotalDutiableUOM
            End Get
            Set(ByVal Value As String)
                mstrTotalDutiableUOM = Value
            End Set
        End Property
        ''' <summary>
        ''' Unit price amount, currency code and exchange rate are three separate slots; an unset
        ''' rate reads 0.0, so multiplying a price of 12.5 by it yields 0, not 12.5.
        ''' </summary>
        Private mdblUnitPriceAmount As Double
        Public Property UnitPriceAmount() As Double
            Get
                Return mdblUnitPriceAmount
            End Get
            Set(ByVal Value As Double)
                mdblUnitPriceAmount = Value
            End Set
        End Property
        Private mstrUnitPriceCurrencyCode As String
        Public Property UnitPriceCurrencyCode() As String
            Get
                Return mstrUnitPriceCurrencyCode
            End Get
            Set(ByVal Value As String)
                mstrUnitPriceCurrencyCode = Value
            End Set
        End Property
        ''' <summary>
        ''' Like every exchange rate here, a Double with no lower bound, so zero or negative rates
        ''' are accepted.
        ''' </summary>
        Private mdblUnitPriceExchangeRate As Double
        Public Property UnitPriceExchangeRate() As Double
            Get
                Return mdblUnitPriceExchangeRate
            End Get
            Set(ByVal Value As Double)
                mdblUnitPriceExchangeRate = Value
            End Set
        End Property
        ''' <summary>
        ''' JobNumber, CRNumber and UserID are plain fields here, and no constructor fills them, so
        ''' they stay Nothing until a caller assigns them.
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

        ''' <summary>
        ''' Overrides PermitRecord's ChildKeyColumn with the fixed column name "Item_Number"; it
        ''' reads no instance state, so every Item returns the same string, and renaming that column
        ''' means changing this literal.
        ''' </summary>
        Protected Friend Overrides Function ChildKeyColumn() As String
            Return "Item_Number"
        End Function
    End Class
End Namespace
