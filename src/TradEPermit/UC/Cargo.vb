Namespace Global.TradEPermit.UC

    ''' <summary>The cargo part of a declaration.</summary>
    Public Class Cargo
        Inherits PermitRecord

        ''' <summary>
        ''' The string fields in this class stay Nothing, not an empty string, until they are set.
        ''' </summary>
        Private mstrCargoPackingType As String
        Public Property CargoPackingType() As String
            Get
                Return mstrCargoPackingType
            End Get
            Set(ByVal Value As String)
                mstrCargoPackingType = Value
            End Set
        End Property
        ''' <summary>
        ''' Despite its name, this holds a Date, not a length of time. It pairs with
        ''' ExhibitionTemporaryImportPeriodStart below. A Date field that is never set reads as
        ''' Date.MinValue, so a reader must test for that value to tell an unset date from a real
        ''' one.
        ''' </summary>
        Private mdteExhibitionTemporaryImportPeriod As Date
        Public Property ExhibitionTemporaryImportPeriod() As Date
            Get
                Return mdteExhibitionTemporaryImportPeriod
            End Get
            Set(ByVal Value As Date)
                mdteExhibitionTemporaryImportPeriod = Value
            End Set
        End Property
        ''' <summary>
        ''' Date is a value type, so an unset start reads as Date.MinValue, never Nothing. Nothing
        ''' here checks that it falls before ExhibitionTemporaryImportPeriod.
        ''' </summary>
        Private mdteExhibitionTemporaryImportPeriodStart As Date
        Public Property ExhibitionTemporaryImportPeriodStart() As Date
            Get
                Return mdteExhibitionTemporaryImportPeriodStart
            End Get
            Set(ByVal Value As Date)
                mdteExhibitionTemporaryImportPeriodStart = Value
            End Set
        End Property
        ''' <summary>
        ''' Receipt and release each keep a code and a separate name-and-address string, and nothing
        ''' links the two. Changing a code leaves the old name and address in place unless that
        ''' field is also updated.
        ''' </summary>
        Private mstrReceiptLocationCode As String
        Public Property ReceiptLocationCode() As String
            Get
                Return mstrReceiptLocationCode
            End Get
            Set(ByVal Value As String)
                mstrReceiptLocationCode = Value
            End Set
        End Property
        Private mstrReceiptLocationNameAddress As String
        Public Property ReceiptLocationNameAddress() As String
            Get
                Return mstrReceiptLocationNameAddress
            End Get
            Set(ByVal Value As String)
                mstrReceiptLocationNameAddress = Value
            End Set
        End Property
        ''' <summary>
        ''' Same pairing as receipt: the release code and its name/address are set independently.
        ''' </summary>
        Private mstrReleaseLocationCode As String
        Public Property ReleaseLocationCode() As String
            Get
                Return mstrReleaseLocationCode
            End Get
            Set(ByVal Value As String)
                mstrReleaseLocationCode = Value
            End Set
        End Property
        Private mstrReleaseLocationNameAddress As String
        Public Property ReleaseLocationNameAddress() As String
            Get
                Return mstrReleaseLocationNameAddress
            End Get
            Set(ByVal Value As String)
                mstrReleaseLocationNameAddress = Value
            End Set
        End Property
        ''' <summary>
        ''' Like the other Date fields, an unset removal start reads as Date.MinValue. It is not
        ''' compared with the exhibition dates.
        ''' </summary>
        Private mdteRemovalStartDate As Date
        Public Property RemovalStartDate() As Date
            Get
                Return mdteRemovalStartDate
            End Get
            Set(ByVal Value As Date)
                mdteRemovalStartDate = Value
            End Set
        End Property
        ''' <summary>
        ''' Storage keeps a code only, with no name-and-address companion, unlike receipt and
        ''' release.
        ''' </summary>
        Private mstrStorageLocationCode As String
        Public Property StorageLocationCode() As String
            Get
                Return mstrStorageLocationCode
            End Get
            Set(ByVal Value As String)
                mstrStorageLocationCode = Value
            End Set
        End Property
        ''' <summary>
        ''' Boolean, so an indicator that is never set reads as False and cannot be told apart from
        ''' an explicit False.
        ''' </summary>
        Private mbolSupplyIndicator As Boolean
        Public Property SupplyIndicator() As Boolean
            Get
                Return mbolSupplyIndicator
            End Get
            Set(ByVal Value As Boolean)
                mbolSupplyIndicator = Value
            End Set
        End Property
    End Class
End Namespace
