Imports TradEConnectDC

Namespace Global.TradEConnectUC

    ''' <summary>The main menu of each account type, from ttec_menu.</summary>
    Public Class UIMenu
        Private Shared mobjInstance As UIMenu

        Public Shared Function getInstance() As UIMenu
            If mobjInstance Is Nothing Then mobjInstance = New UIMenu()
            Return mobjInstance
        End Function

        ''' <summary>
        ''' The menu items of the account type in Tables(0): menu_id, menu_caption, menu_under_id (NULL at the top),
        ''' Menu_Order, menu_shortcut (a Shortcut name or empty) and enabled (0 = greyed).
        ''' </summary>
        Public Function GetMenuStructure(ByVal strAccountType As String) As DataSet
            Dim dsMenu As New DataSet("Menu")
            Dim dtMenu As DataTable = DBHelper.GetDataTable("SELECT menu_id, menu_caption, menu_under_id, Menu_Order, menu_shortcut, " &
                "enabled FROM ttec_menu WHERE Account_Type = @p0 ORDER BY Menu_Order, menu_id", strAccountType)
            dtMenu.TableName = "Menu"
            dsMenu.Tables.Add(dtMenu)
            Return dsMenu
        End Function
    End Class
End Namespace
