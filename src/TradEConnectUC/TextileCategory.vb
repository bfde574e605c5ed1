Namespace Global.TradEConnectUC

    ''' <summary>A textile category of a country (ttec_textile_category_code), keyed by CategoryCode &amp; Country.</summary>
    Public Class TextileCategory
        Inherits BusinessBase

        Public Sub New()
            MyBase.New("ttec_textile_category_code", "Category_Code", "Country")
        End Sub

        Public Property CategoryCode As String
        Public Property Country As String
        Public Property UOM As String
        Public Property QuotaIndicator As Boolean
        Public Property Desc1 As String
        Public Property Desc2 As String
        Public Property Desc3 As String
        Public Property Desc4 As String
        Public Property Desc5 As String
        Public Property Desc6 As String
        Public Property Desc7 As String
        Public Property Desc8 As String
        Public Property Desc9 As String
        Public Property Desc10 As String
        Public Property Desc11 As String
        Public Property Desc12 As String
        Public Property Desc13 As String

        ''' <summary>The edit form of a Textile Category Code: adds or updates the record it is given.</summary>
        Public Class frmTextileCategory
            Inherits CalnoRix.Windows.Control.Base.frmCodeMaintenance

            Public Sub New(ByVal objRecord As TextileCategory)
                MyBase.New("Textile Category Code", objRecord, New String() {"CategoryCode", "Country"})
            End Sub
        End Class
    End Class
End Namespace
