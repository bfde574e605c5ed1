Namespace Global.TradEConnectUC

    ''' <summary>A harmonised system code (ttec_harmonise_system_code), keyed by InhouseShortCode.</summary>
    Public Class HarmoniseSystemCode
        Inherits BusinessBase

        Public Sub New()
            MyBase.New("ttec_harmonise_system_code", "Inhouse_Short_Code")
            Rename("IM_CA_Description", "ImportCADescription")
            Rename("EX_CA_Description", "ExportCADescription")
            Rename("TP_CA_Description", "TranshipmentCADescription")
        End Sub

        Public Property InhouseShortCode As String
        Public Property HSCode As String
        Public Property SITCCode As String
        Public Property Description1 As String
        Public Property Description2 As String
        Public Property Description3 As String
        Public Property Description4 As String
        Public Property Description5 As String
        Public Property Description6 As String
        Public Property Description7 As String
        Public Property Description8 As String
        Public Property Description9 As String
        Public Property Description10 As String
        Public Property Description11 As String
        Public Property HSUOM As String
        Public Property HSType As String
        Public Property SixDigitAHTNIndicator As Boolean
        Public Property Brand As String
        Public Property Model As String
        Public Property ControlledIndicator As Boolean
        Public Property ImportIndicator As Boolean
        Public Property ExportIndicator As Boolean
        Public Property TranshipmentIndicator As Boolean
        Public Property DutyRateDescription As String
        Public Property DutyRateUOM As String
        Public Property DutyRateType As String
        Public Property DutyRate1Full As Double
        Public Property DutyRate2Excise As Double
        Public Property DutyRate3 As Double
        Public Property PreferentialRate As Double
        Public Property OtherTaxRate As Double
        Public Property POImportIndicator As Boolean
        Public Property POExportIndicator As Boolean
        Public Property POBothIndicator As Boolean
        Public Property PODescription As String
        Public Property ImportCADescription As String
        Public Property ExportCADescription As String
        Public Property TranshipmentCADescription As String
        Public Property ReleaseNumber As String
        Public Property ReleaseDate As Date
        Public Property PreviousReleaseNumber As String
        Public Property PreviousReleaseDate As Date
        Public Property ReferenceID As String
        Public Property EffectiveDate As Date
        Public Property ExpiryDate As Date

        ''' <summary>Writes the HS code's own row (the code updates pass "HSOnly"; no other scope is used).</summary>
        Public Overloads Sub Update(ByVal strUpdateScope As String)
            Update()
        End Sub

        ''' <summary>The edit form of a Harmonise System Code: adds or updates the record it is given.</summary>
        Public Class frmHarmoniseSystemCode
            Inherits CalnoRix.Windows.Control.Base.frmCodeMaintenance

            Public Sub New(ByVal objRecord As HarmoniseSystemCode)
                MyBase.New("Harmonise System Code", objRecord, New String() {"InhouseShortCode"})
            End Sub
        End Class
    End Class
End Namespace
