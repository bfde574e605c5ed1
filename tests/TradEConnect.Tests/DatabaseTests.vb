Imports TradEConnectDC

''' <summary>The database the program makes from its shipped script.</summary>
Public Class DatabaseTests
    <Fact>
    Public Sub CreatesDatabaseFromScriptAndRunsParameterisedSql()
        Assert.True(DBHelper.EnsureDatabase())
        DBHelper.ExecuteNonQuery("INSERT INTO ttec_schema_version (Version) VALUES (@p0)", "test")
        Assert.True(CInt(DBHelper.ExecuteScalar("SELECT COUNT(*) FROM ttec_schema_version WHERE Version = @p0", "test")) > 0)
    End Sub
End Class
