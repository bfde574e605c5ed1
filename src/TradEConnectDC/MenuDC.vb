Namespace Global.TradEConnectDC

    ''' <summary>The numbered rights of ttec_menu_rights.</summary>
    Public Class MenuDC
        ''' <summary>The caption of the right when it is withheld (Enabled = 0); "" when it is granted or not listed.</summary>
        Public Function GetRightByID(ByVal intRightID As Integer) As String
            Dim objCaption As Object = DBHelper.ExecuteScalar("SELECT Right_Caption FROM ttec_menu_rights WHERE Right_ID = @p0 " &
                "AND Enabled = 0", intRightID)
            If objCaption Is Nothing OrElse IsDBNull(objCaption) Then Return ""
            Return CStr(objCaption)
        End Function
    End Class
End Namespace
