Namespace Global.TradEConnectUC

    ''' <summary>A Singapore place code (ttec_singapore_place_code), keyed by InhouseShortCode &amp; PlaceCode.</summary>
    Public Class SingaporePlace
        Inherits BusinessBase

        Public Sub New()
            MyBase.New("ttec_singapore_place_code", "Inhouse_Short_Code", "Place_Code")
        End Sub

        Public Property InhouseShortCode As String
        Public Property PlaceCode As String
        Public Property PlaceDescription As String
        Public Property PlaceNameAddress1 As String
        Public Property PlaceNameAddress2 As String
        Public Property PlaceNameAddress3 As String
        Public Property PlaceCategory As String
        Public Property ReleaseNumber As String
        Public Property ReleaseDate As Date
        Public Property PreviousReleaseNumber As String
        Public Property PreviousReleaseDate As Date
        Public Property ReferenceID As String
        Public Property EffectiveDate As Date
        Public Property ExpiryDate As Date

        ''' <summary>The text of the list's first column, "Inhouse/Short Code".</summary>
        Public Overrides Function ToString() As String
            Return InhouseShortCode
        End Function

        ''' <summary>The edit form of a Singapore Place Code: adds or updates the record it is given.</summary>
        Public Class frmSingaporePlace
            Inherits CalnoRix.Windows.Control.Base.frmCodeMaintenance

            Public Sub New(ByVal objRecord As SingaporePlace)
                MyBase.New("Singapore Place Code", objRecord, New String() {"InhouseShortCode", "PlaceCode"})
            End Sub
        End Class
    End Class
End Namespace
