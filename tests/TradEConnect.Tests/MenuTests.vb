Imports TradEConnectDC
Imports TradEConnectUC

''' <summary>The main menu and rights of an account type, read as frmMain.6 LoadMenus/AddItems and frmMain.5 GetRight read them.</summary>
Public Class MenuTests
    Public Sub New()
        DBHelper.EnsureDatabase()
    End Sub

    <Fact>
    Public Sub MenuStructureOfAnAccountType()
        Dim strType As String = "T" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim strSQL As String = "INSERT INTO ttec_menu (Account_Type, menu_id, menu_caption, menu_under_id, Menu_Order, menu_shortcut, enabled) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6)"
        DBHelper.ExecuteNonQuery(strSQL, strType, 1, "&File", Nothing, 1, "", 1)
        DBHelper.ExecuteNonQuery(strSQL, strType, 3, "E&xit", 1, 2, "CtrlQ", 1)
        DBHelper.ExecuteNonQuery(strSQL, strType, 2, "&IPTDEC - In Payment Declaration", 1, 1, "", 0)
        DBHelper.ExecuteNonQuery(strSQL, "Other", 1, "&Other", Nothing, 1, "", 1)

        Dim dsMenu As DataSet = UIMenu.getInstance.GetMenuStructure(strType)
        Dim dvList As New DataView(dsMenu.Tables(0))
        dvList.RowFilter = "Menu_Under_ID is null"
        Assert.Equal(1, dvList.Count)
        Assert.Equal("&File", Convert.ToString(dvList(0)("menu_caption")))
        Assert.True(CBool(dvList(0)("enabled")))

        Dim dvListInner As New DataView(dsMenu.Tables(0))
        dvListInner.RowFilter = "menu_under_id = " & Convert.ToInt32(dvList(0)("menu_id"))
        dvListInner.Sort = "Menu_Order ASC"
        Assert.Equal(2, dvListInner.Count)
        Assert.Equal("&IPTDEC - In Payment Declaration", Convert.ToString(dvListInner(0)("menu_caption")))
        Assert.Equal(0, Convert.ToInt32(dvListInner(0)("enabled")))
        Assert.Equal(System.Windows.Forms.Shortcut.CtrlQ, [Enum].Parse(GetType(System.Windows.Forms.Shortcut), Convert.ToString(dvListInner(1)("menu_shortcut"))))
    End Sub

    <Fact>
    Public Sub RightByIDAnswersTheCaptionOfAWithheldRight()
        Dim intBase As Integer = 100000 + New Random().Next(1, 800000000)
        Dim strSQL As String = "INSERT INTO ttec_menu_rights (Right_ID, Account_Type, Right_Caption, Enabled) VALUES (@p0, @p1, @p2, @p3)"
        DBHelper.ExecuteNonQuery(strSQL, intBase + 28, "GEN1", "&IPTDEC/IPTPMT - In Payment Declaration/Permit", 0)
        DBHelper.ExecuteNonQuery(strSQL, intBase + 29, "GEN1", "I&NPDEC/INPPMT - In Non Payment Declaration/Permit", 1)

        Dim objDc As New MenuDC()
        Assert.Equal("&IPTDEC/IPTPMT - In Payment Declaration/Permit", objDc.GetRightByID(intBase + 28))
        Assert.Equal("", objDc.GetRightByID(intBase + 29))
        Assert.Equal("", objDc.GetRightByID(intBase + 30))
    End Sub
End Class
