Imports TradEConnectDC

Namespace Global.TradEConnectUC

    ''' <summary>The configurations of every company, in CR number order.</summary>
    Public Class Configurations
        Inherits CollectionBase

        ''' <summary>With bolLoadAll, loads every row of ttec_configuration_code at once.</summary>
        Public Sub New(ByVal bolLoadAll As Boolean)
            ' Without bolLoadAll the collection is returned empty.
            If Not bolLoadAll Then Return
            ' One query fetches the keys in CR number order, and then each Configuration runs its
            ' own LoadRecord. Loading n companies therefore makes n + 1 reads, and with no rows
            ' the collection stays empty.
            For Each drConfig As DataRow In DBHelper.GetDataTable("SELECT Company_CR_Number FROM ttec_configuration_code " &
                    "ORDER BY Company_CR_Number").Rows
                Dim objConfig As New Configuration(CStr(drConfig("Company_CR_Number")))
                objConfig.LoadRecord()
                List.Add(objConfig)
            Next
        End Sub

        ''' <summary>
        ''' Casts the stored item back to Configuration; an index outside 0 to Count - 1 throws from
        ''' the underlying list.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal intIndex As Integer) As Configuration
            Get
                Return CType(List(intIndex), Configuration)
            End Get
        End Property
    End Class
End Namespace
