Namespace Global.TradEConnectUC

    ''' <summary>An international port code (ttec_international_port_code), keyed by PortCode.</summary>
    Public Class InternationalPort
        Inherits BusinessBase

        ''' <summary>
        ''' Passes the table ttec_international_port_code and its key column Port_Code to the base.
        ''' The edit form below names PortCode as its key field, so the column and the property must
        ''' stay paired if either is renamed.
        ''' </summary>
        Public Sub New()
            MyBase.New("ttec_international_port_code", "Port_Code")
        End Sub

        ''' <summary>
        ''' This is the key value. No initial value is given, so it is Nothing until set.
        ''' </summary>
        Private mstrPortCode As String
        Public Property PortCode() As String
            Get
                Return mstrPortCode
            End Get
            Set(ByVal Value As String)
                mstrPortCode = Value
            End Set
        End Property
        Private mstrPortName As String
        Public Property PortName() As String
            Get
                Return mstrPortName
            End Get
            Set(ByVal Value As String)
                mstrPortName = Value
            End Set
        End Property
        ''' <summary>
        ''' The three PO indicators are independent Booleans that default to False. Nothing in this
        ''' class keeps import, export and both consistent with each other, so a record may carry
        ''' any combination.
        ''' </summary>
        Private mbolPOImportIndicator As Boolean
        Public Property POImportIndicator() As Boolean
            Get
                Return mbolPOImportIndicator
            End Get
            Set(ByVal Value As Boolean)
                mbolPOImportIndicator = Value
            End Set
        End Property
        Private mbolPOExportIndicator As Boolean
        Public Property POExportIndicator() As Boolean
            Get
                Return mbolPOExportIndicator
            End Get
            Set(ByVal Value As Boolean)
                mbolPOExportIndicator = Value
            End Set
        End Property
        Private mbolPOBothIndicator As Boolean
        Public Property POBothIndicator() As Boolean
            Get
                Return mbolPOBothIndicator
            End Get
            Set(ByVal Value As Boolean)
                mbolPOBothIndicator = Value
            End Set
        End Property
        Private mstrPODescription As String
        Public Property PODescription() As String
            Get
                Return mstrPODescription
            End Get
            Set(ByVal Value As String)
                mstrPODescription = Value
            End Set
        End Property
        ''' <summary>
        ''' The current and previous release number and date are stored side by side as separate
        ''' fields. No code here moves the current pair into the previous pair.
        ''' </summary>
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
        ''' Unset Date fields hold the language default Date.MinValue, not Nothing. An empty
        ''' release, effective or expiry date therefore reads as that minimum date.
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
        ''' EffectiveDate and ExpiryDate are separate values and no check here orders them, so an
        ''' expiry earlier than the effective date is kept as given.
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
        Private mdteExpiryDate As Date
        Public Property ExpiryDate() As Date
            Get
                Return mdteExpiryDate
            End Get
            Set(ByVal Value As Date)
                mdteExpiryDate = Value
            End Set
        End Property

        ''' <summary>The edit form of a Port Code: adds or updates the record it is given.</summary>
        Public Class frmInternationalPort
            Inherits CalnoRix.Windows.Control.Base.frmCodeMaintenance

            ''' <summary>
            ''' Hands the caption Port Code, the record to edit and a one-entry key list to the base
            ''' form. PortCode is the only field named as key.
            ''' </summary>
            Public Sub New(ByVal objRecord As InternationalPort)
                MyBase.New("Port Code", objRecord, New String() {"PortCode"})
            End Sub
        End Class
    End Class
End Namespace
