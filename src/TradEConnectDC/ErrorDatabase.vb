Namespace Global.TradEConnectDC

    ''' <summary>The error store: one row in ttec_error_log for each exception the program logs.</summary>
    Public Class ErrorDatabase
        Public Shared Sub LogException(ByVal ex As Exception)
            DBHelper.ExecuteNonQuery("INSERT INTO ttec_error_log (Error_DateTime, Error_Type, Error_Message, Error_Source, Stack_Trace) " & _
                "VALUES (@p0, @p1, @p2, @p3, @p4)", Now, ex.GetType().FullName, ex.Message, ex.Source, ex.StackTrace)
        End Sub
    End Class
End Namespace
