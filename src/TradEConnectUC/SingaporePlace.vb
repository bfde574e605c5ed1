Namespace Global.TradEConnectUC

    ''' <summary>A Singapore place code (ttec_singapore_place_code), keyed by InhouseShortCode &amp; PlaceCode.</summary>
    Public Class SingaporePlace
        Inherits BusinessBase

        ''' <summary>
        ''' Creates an empty record; the base receives the table name, then the key columns
        ''' Inhouse_Short_Code and Place_Code, in the same order as the key properties the edit form
        ''' lists.
        ''' </summary>
        Public Sub New()
            MyBase.New("ttec_singapore_place_code", "Inhouse_Short_Code", "Place_Code")
        End Sub

        ''' <summary>
        ''' First key part, mapped to the Inhouse_Short_Code column; like the other String fields of
        ''' this class it holds Nothing until set, and its setter stores any value without trimming
        ''' or checking it.
        ''' </summary>
        Private mstrInhouseShortCode As String
        Public Property InhouseShortCode() As String
            Get
                Return mstrInhouseShortCode
            End Get
            Set(ByVal Value As String)
                mstrInhouseShortCode = Value
            End Set
        End Property
        ''' <summary>
        ''' Second key part, mapped to Place_Code; a record needs both this and InhouseShortCode set
        ''' before its key is complete.
        ''' </summary>
        Private mstrPlaceCode As String
        Public Property PlaceCode() As String
            Get
                Return mstrPlaceCode
            End Get
            Set(ByVal Value As String)
                mstrPlaceCode = Value
            End Set
        End Property
        Private mstrPlaceDescription As String
        Public Property PlaceDescription() As String
            Get
                Return mstrPlaceDescription
            End Get
            Set(ByVal Value As String)
                mstrPlaceDescription = Value
            End Set
        End Property
        Private mstrPlaceNameAddress1 As String
        Public Property PlaceNameAddress1() As String
            Get
                Return mstrPlaceNameAddress1
            End Get
            Set(ByVal Value As String)
                mstrPlaceNameAddress1 = Value
            End Set
        End Property
        Private mstrPlaceNameAddress2 As String
        Public Property PlaceNameAddress2() As String
            Get
                Return mstrPlaceNameAddress2
            End Get
            Set(ByVal Value As String)
                mstrPlaceNameAddress2 = Value
            End Set
        End Property
        Private mstrPlaceNameAddress3 As String
        Public Property PlaceNameAddress3() As String
            Get
                Return mstrPlaceNameAddress3
            End Get
            Set(ByVal Value As String)
                mstrPlaceNameAddress3 = Value
            End Set
        End Property
        ''' <summary>
        ''' Stored as given; this class does not check the category against any list of allowed
        ''' values.
        ''' </summary>
        Private mstrPlaceCategory As String
        Public Property PlaceCategory() As String
            Get
                Return mstrPlaceCategory
            End Get
            Set(ByVal Value As String)
                mstrPlaceCategory = Value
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
        ''' Date is a value type, so an unset release date holds Date.MinValue (1 January of year 1)
        ''' rather than Nothing; test for that value before treating it as a real date.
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
        ''' <summary>
        ''' Kept beside the current release number with no link between them; changing ReleaseNumber
        ''' does not move the old value here, so callers must set both.
        ''' </summary>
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
        ''' No check keeps EffectiveDate on or before ExpiryDate, and either may stay at its
        ''' Date.MinValue default.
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

        ''' <summary>The text of the list's first column, "Inhouse/Short Code".</summary>
        Public Overrides Function ToString() As String
            ' A record whose InhouseShortCode was never set yields Nothing here, so code that
            ' shows this text must allow for a missing value.
            Return InhouseShortCode
        End Function

        ''' <summary>The edit form of a Singapore Place Code: adds or updates the record it is given.</summary>
        Public Class frmSingaporePlace
            Inherits CalnoRix.Windows.Control.Base.frmCodeMaintenance

            ''' <summary>
            ''' Passes the caption, the record and the key property names; the strings are spelled
            ''' as this class's properties, so renaming InhouseShortCode or PlaceCode means editing
            ''' them here too.
            ''' </summary>
            Public Sub New(ByVal objRecord As SingaporePlace)
                MyBase.New("Singapore Place Code", objRecord, New String() {"InhouseShortCode", "PlaceCode"})
            End Sub
        End Class
    End Class
End Namespace
