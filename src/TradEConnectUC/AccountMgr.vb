Imports TradEConnectDC

Namespace Global.TradEConnectUC

    ''' <summary>Every Account, keyed by UserID; one shared instance that GetInstanceRefresh reloads from ttec_account.</summary>
    Public Class AccountMgr
        Inherits DictionaryBase

        ''' <summary>
        ''' The loaded set shared by all callers; it stays Nothing until GetInstance or
        ''' GetInstanceRefresh first runs.
        ''' </summary>
        Private Shared mobjInstance As AccountMgr

        Public Shared Function GetInstance() As AccountMgr
            If mobjInstance Is Nothing Then GetInstanceRefresh()
            Return mobjInstance
        End Function

        Public Shared Sub GetInstanceRefresh()
            ' Rows fill a new manager, and only then does it replace the shared one, so a query
            ' that fails leaves the previous set in place.
            Dim objMgr As New AccountMgr()
            For Each drAccount As DataRow In DBHelper.GetDataTable("SELECT * FROM ttec_account ORDER BY User_ID").Rows
                Dim objAccount As New Account()
                objAccount.FillFromRow(drAccount)
                ' Add overwrites by UserID, so when two rows have the same User_ID the later one
                ' wins.
                objMgr.Add(objAccount)
            Next
            mobjInstance = objMgr
        End Sub

        ''' <summary>The account of this UserID, or Nothing.</summary>
        Default Public ReadOnly Property Item(ByVal strUserID As String) As Account
            Get
                Return CType(Dictionary(strUserID), Account)
            End Get
        End Property

        Public Sub Add(ByVal objAccount As Account)
            Dictionary(objAccount.UserID) = objAccount
        End Sub

        Public Sub Remove(ByVal strUserID As String)
            ' An unknown UserID is ignored.
            Dictionary.Remove(strUserID)
        End Sub
    End Class
End Namespace
