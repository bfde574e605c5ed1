Namespace Global.TradEConnectUC

    ''' <summary>A country code (ttec_country_code), keyed by CountryCode. Its edit form is the nested frmCountry.</summary>
    Partial Public Class Country
        Inherits BusinessBase

        Public Sub New()
            MyBase.New("ttec_country_code", "Country_Code")
        End Sub

        Public Property CountryCode As String
        Public Property CountryName As String
        Public Property POImportIndicator As Boolean
        Public Property POExportIndicator As Boolean
        Public Property POBothIndicator As Boolean
        Public Property PODescription As String
        Public Property ReleaseNumber As String
        Public Property ReleaseDate As Date
        Public Property PreviousReleaseNumber As String
        Public Property PreviousReleaseDate As Date
        Public Property ReferenceID As String
        Public Property EffectiveDate As Date
        Public Property ExpiryDate As Date

        ''' <summary>The edit form of a Country Code: adds or updates the record it is given.</summary>
        Public Class frmCountry
            Inherits CalnoRix.Windows.Control.Base.frmCodeMaintenance

            Public Sub New(ByVal objRecord As Country)
                MyBase.New("Country Code", objRecord, New String() {"CountryCode"})
            End Sub
        End Class
    End Class
End Namespace
