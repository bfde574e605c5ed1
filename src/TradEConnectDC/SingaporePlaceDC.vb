Namespace Global.TradEConnectDC

    ''' <summary>Data access of the Singapore place codes.</summary>
    Public Class SingaporePlaceDC

        ''' <summary>Every row of ttec_singapore_place_code.</summary>
        Public Function LoadProxy() As DataSet
            Dim dsPlaces As New DataSet
            dsPlaces.Tables.Add(DBHelper.GetDataTable("SELECT * FROM ttec_singapore_place_code"))
            Return dsPlaces
        End Function
    End Class
End Namespace
