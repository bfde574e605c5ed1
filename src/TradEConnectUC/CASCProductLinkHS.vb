Namespace Global.TradEConnectUC

    ''' <summary>A CASC product code of an HS short code (ttec_casc_product_code_link_hs), keyed by InhouseShortCode &amp; CASCProductCode.</summary>
    Public Class CASCProductLinkHS
        Inherits BusinessBase

        ''' <summary>
        ''' The constructor takes no parameters, as BusinessMgr's New constraint and Duplicate's
        ''' Activator.CreateInstance need. The base constructor then sets every String property here
        ''' to "" and every Date to CalnoRixConstant.MinDate, and no field initializer follows to
        ''' undo it.
        ''' </summary>
        Public Sub New()
            ' Key joins the two key columns in this order with no separator, so InhouseShortCode
            ' "AB" with CASCProductCode "123" gives the manager key "AB123". Each column finds its
            ' property by dropping underscores, so Inhouse_Short_Code maps to InhouseShortCode.
            MyBase.New("ttec_casc_product_code_link_hs", "Inhouse_Short_Code", "CASC_Product_Code")
        End Sub

        ''' <summary>
        ''' Duplicate blanks this and CASCProductCode by setting "" through reflection, which works
        ''' only because both key properties are Strings.
        ''' </summary>
        Private mstrInhouseShortCode As String
        Public Property InhouseShortCode() As String
            Get
                Return mstrInhouseShortCode
            End Get
            Set(ByVal Value As String)
                ' Update leaves the key columns out of SET and finds the row by their current
                ' values, so changing this before Update targets the row with the new key, not the
                ' one loaded.
                mstrInhouseShortCode = Value
            End Set
        End Property
        Private mstrCASCProductCode As String
        Public Property CASCProductCode() As String
            Get
                Return mstrCASCProductCode
            End Get
            Set(ByVal Value As String)
                mstrCASCProductCode = Value
            End Set
        End Property
        ''' <summary>
        ''' When this Double's column holds DBNull, Fill sets nothing, so the value read earlier, or
        ''' 0 on a new record, stays.
        ''' </summary>
        Private mdblCASCProductQuantity As Double
        Public Property CASCProductQuantity() As Double
            Get
                Return mdblCASCProductQuantity
            End Get
            Set(ByVal Value As Double)
                mdblCASCProductQuantity = Value
            End Set
        End Property
        ''' <summary>
        ''' Strings read by Fill lose trailing spaces, so a padded value such as "KG  " arrives as
        ''' "KG".
        ''' </summary>
        Private mstrCASCProductUOM As String
        Public Property CASCProductUOM() As String
            Get
                Return mstrCASCProductUOM
            End Get
            Set(ByVal Value As String)
                mstrCASCProductUOM = Value
            End Set
        End Property
        Private mstrDescription1 As String
        Public Property Description1() As String
            Get
                Return mstrDescription1
            End Get
            Set(ByVal Value As String)
                mstrDescription1 = Value
            End Set
        End Property
        ''' <summary>
        ''' ColumnValue writes Booleans as 1 or 0, and Fill turns the stored value back with
        ''' CTypeDynamic.
        ''' </summary>
        Private mbolImportIndicator As Boolean
        Public Property ImportIndicator() As Boolean
            Get
                Return mbolImportIndicator
            End Get
            Set(ByVal Value As Boolean)
                mbolImportIndicator = Value
            End Set
        End Property
        ''' <summary>
        ''' A column reaches this property only if its name, with underscores removed, equals
        ''' IMControlDepartement in any case. Renaming the property needs a Rename call in the
        ''' constructor to keep the mapping.
        ''' </summary>
        Private mstrIMControlDepartement As String
        Public Property IMControlDepartement() As String
            Get
                Return mstrIMControlDepartement
            End Get
            Set(ByVal Value As String)
                mstrIMControlDepartement = Value
            End Set
        End Property
        Private mstrIMCDDescription As String
        Public Property IMCDDescription() As String
            Get
                Return mstrIMCDDescription
            End Get
            Set(ByVal Value As String)
                mstrIMCDDescription = Value
            End Set
        End Property
        Private mbolExportIndicator As Boolean
        Public Property ExportIndicator() As Boolean
            Get
                Return mbolExportIndicator
            End Get
            Set(ByVal Value As Boolean)
                mbolExportIndicator = Value
            End Set
        End Property
        Private mstrEXControlDepartement As String
        Public Property EXControlDepartement() As String
            Get
                Return mstrEXControlDepartement
            End Get
            Set(ByVal Value As String)
                mstrEXControlDepartement = Value
            End Set
        End Property
        Private mstrEXCDDescription As String
        Public Property EXCDDescription() As String
            Get
                Return mstrEXCDDescription
            End Get
            Set(ByVal Value As String)
                mstrEXCDDescription = Value
            End Set
        End Property
        ''' <summary>
        ''' Like the import and export indicators, this is saved as 1 for True and 0 for False.
        ''' </summary>
        Private mbolTranshipmentIndicator As Boolean
        Public Property TranshipmentIndicator() As Boolean
            Get
                Return mbolTranshipmentIndicator
            End Get
            Set(ByVal Value As Boolean)
                mbolTranshipmentIndicator = Value
            End Set
        End Property
        Private mstrTPControlDepartement As String
        Public Property TPControlDepartement() As String
            Get
                Return mstrTPControlDepartement
            End Get
            Set(ByVal Value As String)
                mstrTPControlDepartement = Value
            End Set
        End Property
        Private mstrTPCDDescription As String
        Public Property TPCDDescription() As String
            Get
                Return mstrTPCDDescription
            End Get
            Set(ByVal Value As String)
                mstrTPCDDescription = Value
            End Set
        End Property
        Private mstrReleaseNumber As String
        Public Property ReleaseNumber() As String
            Get
                Return mstrReleaseNumber
            End Get
            Set(ByVal Value As String)
                mstrReleaseNumber = Value
            End Set
        End Property
        ''' <summary>
        ''' A DBNull date is read as CalnoRixConstant.MinDate, and Save and Update write that value
        ''' back rather than DBNull, so "no date" is stored as MinDate.
        ''' </summary>
        Private mdteReleaseDate As Date
        Public Property ReleaseDate() As Date
            Get
                Return mdteReleaseDate
            End Get
            Set(ByVal Value As Date)
                mdteReleaseDate = Value
            End Set
        End Property
        Private mstrPreviousReleaseNumber As String
        Public Property PreviousReleaseNumber() As String
            Get
                Return mstrPreviousReleaseNumber
            End Get
            Set(ByVal Value As String)
                mstrPreviousReleaseNumber = Value
            End Set
        End Property
        Private mdtePreviousReleaseDate As Date
        Public Property PreviousReleaseDate() As Date
            Get
                Return mdtePreviousReleaseDate
            End Get
            Set(ByVal Value As Date)
                mdtePreviousReleaseDate = Value
            End Set
        End Property
        Private mstrReferenceID As String
        Public Property ReferenceID() As String
            Get
                Return mstrReferenceID
            End Get
            Set(ByVal Value As String)
                mstrReferenceID = Value
            End Set
        End Property
        ''' <summary>
        ''' The table's Time_Stamp column, if it has one, needs no property here: Save and Update
        ''' always write Now to it.
        ''' </summary>
        Private mdteEffectiveDate As Date
        Public Property EffectiveDate() As Date
            Get
                Return mdteEffectiveDate
            End Get
            Set(ByVal Value As Date)
                mdteEffectiveDate = Value
            End Set
        End Property
        ''' <summary>
        ''' Properties are written only for columns the table has, and a property with no matching
        ''' column is never read or written.
        ''' </summary>
        Private mdteExpiryDate As Date
        Public Property ExpiryDate() As Date
            Get
                Return mdteExpiryDate
            End Get
            Set(ByVal Value As Date)
                mdteExpiryDate = Value
            End Set
        End Property
    End Class
End Namespace
