Imports TradEConnectDC

Namespace Global.TradEConnectUC

    ''' <summary>The job-number ranges of one company.</summary>
    Public Class SequenceNumbers
        Inherits CollectionBase

        ''' <summary>With bolLoadAll, loads every range of the company at once.</summary>
        Public Sub New(ByVal bolLoadAll As Boolean, ByVal strCompanyCRNumber As String)
            If Not bolLoadAll Then Return
            For Each drRange As DataRow In DBHelper.GetDataTable("SELECT * FROM ttec_sequence_number WHERE Company_CR_Number = @p0 " &
                    "ORDER BY Sequence_Range_Type", strCompanyCRNumber).Rows
                Dim objRange As New SequenceNumber()
                objRange.FillFromRow(drRange)
                List.Add(objRange)
            Next
        End Sub
    End Class
End Namespace
