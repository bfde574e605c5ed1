Namespace Global.TradEConnectUC

    ''' <summary>A harmonised system code (ttec_harmonise_system_code), keyed by InhouseShortCode.</summary>
    Public Class HarmoniseSystemCode
        Inherits BusinessBase

        ''' <summary>
        ''' Passes BusinessBase the table name and its one key column. InhouseShortCode is the
        ''' matching property, and the same Inhouse_Short_Code column also leads the key of the
        ''' customs procedure and processing code tables.
        ''' </summary>
        Public Sub New()
            MyBase.New("ttec_harmonise_system_code", "Inhouse_Short_Code")
            ' Each Rename call gets a column-style name first and the name of a property declared
            ' in this class second. Here IM_CA_Description is paired with ImportCADescription, and
            ' the next two lines pair the EX and TP columns with ExportCADescription and
            ' TranshipmentCADescription.
            Rename("IM_CA_Description", "ImportCADescription")
            Rename("EX_CA_Description", "ExportCADescription")
            Rename("TP_CA_Description", "TranshipmentCADescription")
        End Sub

        ''' <summary>
        ''' InhouseShortCode is the key, and it is also the property name that
        ''' frmHarmoniseSystemCode passes as its key.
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
        ''' HSCode is held apart from the key InhouseShortCode, and nothing in this class derives
        ''' one from the other.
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
        ''' SITCCode is a plain string that is stored as given.
        ''' </summary>
        Private mstrSITCCode As String
        Public Property SITCCode() As String
            Get
                Return mstrSITCCode
            End Get
            Set(ByVal Value As String)
                mstrSITCCode = Value
            End Set
        End Property
        ''' <summary>
        ''' Eleven description strings, numbered 1 to 11, are each stored on their own; none is
        ''' joined, split or trimmed here. Like every string field in this class, each is Nothing
        ''' until filled or set.
        ''' </summary>
        Private mstrDescription1 As String
        Public Property Description1() As String
            Get
                Return mstrDescription1
            End Get
            Set(ByVal Value As String)
                mstrDescription1 = Value
            End Set
        End Property
        Private mstrDescription2 As String
        Public Property Description2() As String
            Get
                Return mstrDescription2
            End Get
            Set(ByVal Value As String)
                mstrDescription2 = Value
            End Set
        End Property
        Private mstrDescription3 As String
        Public Property Description3() As String
            Get
                Return mstrDescription3
            End Get
            Set(ByVal Value As String)
                mstrDescription3 = Value
            End Set
        End Property
        Private mstrDescription4 As String
        Public Property Description4() As String
            Get
                Return mstrDescription4
            End Get
            Set(ByVal Value As String)
                mstrDescription4 = Value
            End Set
        End Property
        Private mstrDescription5 As String
        Public Property Description5() As String
            Get
                Return mstrDescription5
            End Get
            Set(ByVal Value As String)
                mstrDescription5 = Value
            End Set
        End Property
        Private mstrDescription6 As String
        Public Property Description6() As String
            Get
                Return mstrDescription6
            End Get
            Set(ByVal Value As String)
                mstrDescription6 = Value
            End Set
        End Property
        Private mstrDescription7 As String
        Public Property Description7() As String
            Get
                Return mstrDescription7
            End Get
            Set(ByVal Value As String)
                mstrDescription7 = Value
            End Set
        End Property
        Private mstrDescription8 As String
        Public Property Description8() As String
            Get
                Return mstrDescription8
            End Get
            Set(ByVal Value As String)
                mstrDescription8 = Value
            End Set
        End Property
        Private mstrDescription9 As String
        Public Property Description9() As String
            Get
                Return mstrDescription9
            End Get
            Set(ByVal Value As String)
                mstrDescription9 = Value
            End Set
        End Property
        Private mstrDescription10 As String
        Public Property Description10() As String
            Get
                Return mstrDescription10
            End Get
            Set(ByVal Value As String)
                mstrDescription10 = Value
            End Set
        End Property
        Private mstrDescription11 As String
        Public Property Description11() As String
            Get
                Return mstrDescription11
            End Get
            Set(ByVal Value As String)
                mstrDescription11 = Value
            End Set
        End Property
        ''' <summary>
        ''' HSUOM and HSType are free strings that this class does not check against any list.
        ''' </summary>
        Private mstrHSUOM As String
        Public Property HSUOM() As String
            Get
                Return mstrHSUOM
            End Get
            Set(ByVal Value As String)
                mstrHSUOM = Value
            End Set
        End Property
        Private mstrHSType As String
        Public Property HSType() As String
            Get
                Return mstrHSType
            End Get
            Set(ByVal Value As String)
                mstrHSType = Value
            End Set
        End Property
        ''' <summary>
        ''' Boolean fields start as False, so each indicator on an unfilled record reads as not set.
        ''' </summary>
        Private mbolSixDigitAHTNIndicator As Boolean
        Public Property SixDigitAHTNIndicator() As Boolean
            Get
                Return mbolSixDigitAHTNIndicator
            End Get
            Set(ByVal Value As Boolean)
                mbolSixDigitAHTNIndicator = Value
            End Set
        End Property
        ''' <summary>
        ''' Brand and Model are plain strings stored as given.
        ''' </summary>
        Private mstrBrand As String
        Public Property Brand() As String
            Get
                Return mstrBrand
            End Get
            Set(ByVal Value As String)
                mstrBrand = Value
            End Set
        End Property
        Private mstrModel As String
        Public Property Model() As String
            Get
                Return mstrModel
            End Get
            Set(ByVal Value As String)
                mstrModel = Value
            End Set
        End Property
        Private mbolControlledIndicator As Boolean
        Public Property ControlledIndicator() As Boolean
            Get
                Return mbolControlledIndicator
            End Get
            Set(ByVal Value As Boolean)
                mbolControlledIndicator = Value
            End Set
        End Property
        ''' <summary>
        ''' The Import, Export and Transhipment indicators are separate flags. The CA descriptions
        ''' further down are separate strings, and this class does not tie them to these flags.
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
        Private mbolExportIndicator As Boolean
        Public Property ExportIndicator() As Boolean
            Get
                Return mbolExportIndicator
            End Get
            Set(ByVal Value As Boolean)
                mbolExportIndicator = Value
            End Set
        End Property
        Private mbolTranshipmentIndicator As Boolean
        Public Property TranshipmentIndicator() As Boolean
            Get
                Return mbolTranshipmentIndicator
            End Get
            Set(ByVal Value As Boolean)
                mbolTranshipmentIndicator = Value
            End Set
        End Property
        ''' <summary>
        ''' The duty rate description, UOM and type are strings held beside the numeric rates below,
        ''' with no link between them enforced here.
        ''' </summary>
        Private mstrDutyRateDescription As String
        Public Property DutyRateDescription() As String
            Get
                Return mstrDutyRateDescription
            End Get
            Set(ByVal Value As String)
                mstrDutyRateDescription = Value
            End Set
        End Property
        Private mstrDutyRateUOM As String
        Public Property DutyRateUOM() As String
            Get
                Return mstrDutyRateUOM
            End Get
            Set(ByVal Value As String)
                mstrDutyRateUOM = Value
            End Set
        End Property
        Private mstrDutyRateType As String
        Public Property DutyRateType() As String
            Get
                Return mstrDutyRateType
            End Get
            Set(ByVal Value As String)
                mstrDutyRateType = Value
            End Set
        End Property
        ''' <summary>
        ''' The duty and tax rates are Doubles that start at 0. This class stores them without
        ''' rounding or range checks, so an unfilled rate reads as 0, not as missing.
        ''' </summary>
        Private mdblDutyRate1Full As Double
        Public Property DutyRate1Full() As Double
            Get
                Return mdblDutyRate1Full
            End Get
            Set(ByVal Value As Double)
                mdblDutyRate1Full = Value
            End Set
        End Property
        Private mdblDutyRate2Excise As Double
        Public Property DutyRate2Excise() As Double
            Get
                Return mdblDutyRate2Excise
            End Get
            Set(ByVal Value As Double)
                mdblDutyRate2Excise = Value
            End Set
        End Property
        Private mdblDutyRate3 As Double
        Public Property DutyRate3() As Double
            Get
                Return mdblDutyRate3
            End Get
            Set(ByVal Value As Double)
                mdblDutyRate3 = Value
            End Set
        End Property
        Private mdblPreferentialRate As Double
        Public Property PreferentialRate() As Double
            Get
                Return mdblPreferentialRate
            End Get
            Set(ByVal Value As Double)
                mdblPreferentialRate = Value
            End Set
        End Property
        Private mdblOtherTaxRate As Double
        Public Property OtherTaxRate() As Double
            Get
                Return mdblOtherTaxRate
            End Get
            Set(ByVal Value As Double)
                mdblOtherTaxRate = Value
            End Set
        End Property
        ''' <summary>
        ''' The PO indicators and PODescription use the same names as the fields on Country, but
        ''' each class holds its own values, and nothing here copies between them.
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
        ''' Filled and saved through the IM_CA_Description pairing set up in the constructor.
        ''' </summary>
        Private mstrImportCADescription As String
        Public Property ImportCADescription() As String
            Get
                Return mstrImportCADescription
            End Get
            Set(ByVal Value As String)
                mstrImportCADescription = Value
            End Set
        End Property
        ''' <summary>
        ''' Filled and saved through the EX_CA_Description pairing set up in the constructor.
        ''' </summary>
        Private mstrExportCADescription As String
        Public Property ExportCADescription() As String
            Get
                Return mstrExportCADescription
            End Get
            Set(ByVal Value As String)
                mstrExportCADescription = Value
            End Set
        End Property
        ''' <summary>
        ''' Filled and saved through the TP_CA_Description pairing set up in the constructor.
        ''' </summary>
        Private mstrTranshipmentCADescription As String
        Public Property TranshipmentCADescription() As String
            Get
                Return mstrTranshipmentCADescription
            End Get
            Set(ByVal Value As String)
                mstrTranshipmentCADescription = Value
            End Set
        End Property
        ''' <summary>
        ''' Release and previous release values are separate fields. Setting a new ReleaseNumber
        ''' here does not move the old one into PreviousReleaseNumber.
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
        ''' Date fields default to Date.MinValue until set, so an unset release date reads as that
        ''' value rather than Nothing.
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
        ''' <summary>
        ''' ReferenceID is a plain string, held and passed on as given.
        ''' </summary>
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
        ''' EffectiveDate and ExpiryDate are stored as given, and this class does not check that one
        ''' comes before the other.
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

        ''' <summary>Writes the HS code's own row (the code updates pass "HSOnly"; no other scope is used).</summary>
        Public Overloads Sub Update(ByVal strUpdateScope As String)
            ' Delegates to the parameterless Update whatever strUpdateScope holds, so "HSOnly" and
            ' any other string, including Nothing, write the same row.
            Update()
        End Sub

        ''' <summary>The edit form of a Harmonise System Code: adds or updates the record it is given.</summary>
        Public Class frmHarmoniseSystemCode
            Inherits CalnoRix.Windows.Control.Base.frmCodeMaintenance

            Public Sub New(ByVal objRecord As HarmoniseSystemCode)
                ' Hands the form its title, the record to edit and the key property names. The
                ' array holds "InhouseShortCode", which is a property name, not the column name
                ' Inhouse_Short_Code.
                MyBase.New("Harmonise System Code", objRecord, New String() {"InhouseShortCode"})
            End Sub
        End Class
    End Class
End Namespace
