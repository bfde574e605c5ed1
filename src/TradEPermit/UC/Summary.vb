Namespace Global.TradEPermit.UC

    ''' <summary>The totals of a declaration (ttec_ted_summary).</summary>
    Public Class Summary
        Inherits PermitRecord

        ''' <summary>
        ''' NumberOfItems is column Number_Of_Items. Integers and Doubles here start at 0, since the
        ''' base constructor defaults only Strings.
        ''' </summary>
        Private mintNumberOfItems As Integer
        Public Property NumberOfItems() As Integer
            Get
                Return mintNumberOfItems
            End Get
            Set(ByVal Value As Integer)
                mintNumberOfItems = Value
            End Set
        End Property
        Private mdblTotalAmountPayable As Double
        ''' <summary>
        ''' Summary has no key properties, yet InsertGraph adds Job_Number, CR_Number and User_ID to
        ''' its row, and LoadParts selects it by them.
        ''' </summary>
        Public Property TotalAmountPayable() As Double
            Get
                Return mdblTotalAmountPayable
            End Get
            Set(ByVal Value As Double)
                mdblTotalAmountPayable = Value
            End Set
        End Property
        Private mdblTotalCIFFOBAmount As Double
        ''' <summary>
        ''' ColumnName splits the capital run only before "Amount", so this is stored as
        ''' Total_CIFFOB_Amount.
        ''' </summary>
        Public Property TotalCIFFOBAmount() As Double
            Get
                Return mdblTotalCIFFOBAmount
            End Get
            Set(ByVal Value As Double)
                mdblTotalCIFFOBAmount = Value
            End Set
        End Property
        Private mdblTotalCustomsDutyAmount As Double
        ''' <summary>
        ''' No constructor is declared, so the implicit parameterless one runs the base constructor,
        ''' and Activator.CreateInstance can build a Summary as a list element.
        ''' </summary>
        Public Property TotalCustomsDutyAmount() As Double
            Get
                Return mdblTotalCustomsDutyAmount
            End Get
            Set(ByVal Value As Double)
                mdblTotalCustomsDutyAmount = Value
            End Set
        End Property
        Private mdblTotalCustomsDutyRefundAmount As Double
        ''' <summary>
        ''' On load, Doubles come back through Convert.ChangeType, so a column stored as another
        ''' numeric type is converted.
        ''' </summary>
        Public Property TotalCustomsDutyRefundAmount() As Double
            Get
                Return mdblTotalCustomsDutyRefundAmount
            End Get
            Set(ByVal Value As Double)
                mdblTotalCustomsDutyRefundAmount = Value
            End Set
        End Property
        Private mdblTotalExciseDutyAmount As Double
        Public Property TotalExciseDutyAmount() As Double
            Get
                Return mdblTotalExciseDutyAmount
            End Get
            Set(ByVal Value As Double)
                mdblTotalExciseDutyAmount = Value
            End Set
        End Property
        Private mdblTotalExciseDutyRefundAmount As Double
        Public Property TotalExciseDutyRefundAmount() As Double
            Get
                Return mdblTotalExciseDutyRefundAmount
            End Get
            Set(ByVal Value As Double)
                mdblTotalExciseDutyRefundAmount = Value
            End Set
        End Property
        Private mdblTotalGoodsServicesTaxAmount As Double
        ''' <summary>
        ''' Long names map word by word, giving Total_Goods_Services_Tax_Amount.
        ''' </summary>
        Public Property TotalGoodsServicesTaxAmount() As Double
            Get
                Return mdblTotalGoodsServicesTaxAmount
            End Get
            Set(ByVal Value As Double)
                mdblTotalGoodsServicesTaxAmount = Value
            End Set
        End Property
        Private mdblTotalGoodsServicesTaxRefundAmount As Double
        Public Property TotalGoodsServicesTaxRefundAmount() As Double
            Get
                Return mdblTotalGoodsServicesTaxRefundAmount
            End Get
            Set(ByVal Value As Double)
                mdblTotalGoodsServicesTaxRefundAmount = Value
            End Set
        End Property
        Private mstrTotalGrossWeightUOM As String
        ''' <summary>
        ''' As a String this starts as "". The trailing capitals stay together, giving
        ''' Total_Gross_Weight_UOM.
        ''' </summary>
        Public Property TotalGrossWeightUOM() As String
            Get
                Return mstrTotalGrossWeightUOM
            End Get
            Set(ByVal Value As String)
                mstrTotalGrossWeightUOM = Value
            End Set
        End Property
        Private mdblTotalGrossWeightValue As Double
        Public Property TotalGrossWeightValue() As Double
            Get
                Return mdblTotalGrossWeightValue
            End Get
            Set(ByVal Value As Double)
                mdblTotalGrossWeightValue = Value
            End Set
        End Property
        Private mdblTotalOtherTaxAmount As Double
        Public Property TotalOtherTaxAmount() As Double
            Get
                Return mdblTotalOtherTaxAmount
            End Get
            Set(ByVal Value As Double)
                mdblTotalOtherTaxAmount = Value
            End Set
        End Property
        Private mdblTotalOtherTaxRefundAmount As Double
        Public Property TotalOtherTaxRefundAmount() As Double
            Get
                Return mdblTotalOtherTaxRefundAmount
            End Get
            Set(ByVal Value As Double)
                mdblTotalOtherTaxRefundAmount = Value
            End Set
        End Property
        Private mstrTotalOuterPackUOM As String
        ''' <summary>
        ''' Likewise stored as Total_Outer_Pack_UOM, and "" until set or loaded.
        ''' </summary>
        Public Property TotalOuterPackUOM() As String
            Get
                Return mstrTotalOuterPackUOM
            End Get
            Set(ByVal Value As String)
                mstrTotalOuterPackUOM = Value
            End Set
        End Property
        Private mdblTotalOuterPackValue As Double
        ''' <summary>
        ''' A NULL in the stored row leaves this at its current value rather than 0, because ReadRow
        ''' skips NULL columns.
        ''' </summary>
        Public Property TotalOuterPackValue() As Double
            Get
                Return mdblTotalOuterPackValue
            End Get
            Set(ByVal Value As Double)
                mdblTotalOuterPackValue = Value
            End Set
        End Property
    End Class
End Namespace
