Imports CalnoRix.ArchiveRestore
Imports CalnoRix.Utilities
Imports TradEConnectDC

''' <summary>Archive moves a company's old declarations out of the ttec_ted_* tables into a file; restore brings them back.</summary>
Public Class ArchiveRestoreTests
    ''' <summary>
    ''' One declaration is one row in the message table and one in the header table, both keyed by
    ''' job and CR number; only the message row gets Date_Created, the date that archiving compares
    ''' with its cut-off.
    ''' </summary>
    Private Shared Sub AddDeclaration(ByVal strJob As String, ByVal strCR As String, ByVal dteCreated As Date)
        DBHelper.ExecuteNonQuery("INSERT INTO ttec_ted_trade_net_message (Job_Number, CR_Number, User_ID, Message_Type, Date_Created) VALUES (@p0, @p1, 'U1', 'IPTDEC', @p2)", strJob, strCR, dteCreated)
        DBHelper.ExecuteNonQuery("INSERT INTO ttec_ted_header (Job_Number, CR_Number, User_ID, Declarant_ID) VALUES (@p0, @p1, 'U1', 'D1')", strJob, strCR)
    End Sub

    ''' <summary>
    ''' The table name is joined into the SQL text, so only the fixed table names of this class
    ''' should be passed; job and CR go in as parameters.
    ''' </summary>
    Private Shared Function Rows(ByVal strTable As String, ByVal strJob As String, ByVal strCR As String) As Integer
        Return CInt(DBHelper.ExecuteScalar("SELECT COUNT(*) FROM " & strTable & " WHERE Job_Number = @p0 AND CR_Number = @p1", strJob, strCR))
    End Function

    ''' <summary>
    ''' A CalnoRixException counts as refused, and a normal return gives False; any other exception
    ''' escapes and fails the test.
    ''' </summary>
    Private Shared Function Refused(ByVal frmRestore As frmRetsore, ByVal strFile As String) As Boolean
        Try
            frmRestore.RestoreArchive(strFile)
        Catch ex As CalnoRixException
            Return True
        End Try
        Return False
    End Function

    Public Sub New()
        DBHelper.EnsureDatabase()
    End Sub

    <Fact>
    Public Sub ArchivesOldDeclarationsToFileAndRestoresThemOnce()
        ' A new GUID as CR number keeps these rows apart from other tests and earlier runs, and it
        ' also names the temp folder the archive is written to.
        Dim strCR As String = Guid.NewGuid().ToString("N")
        Dim strFolder As String = Path.Combine(Path.GetTempPath(), strCR)
        Dim strFile As String = ""
        AddDeclaration("OLD1", strCR, #1/1/2000#)
        AddDeclaration("NEW1", strCR, Now)

        Dim frmArchive As New frmArchive
        frmArchive.DisplayCRNumber = strCR
        frmArchive.DisplayUserID = "U1"
        ' With a cut-off of 1/1/2001, OLD1 (created in 2000) falls before it and NEW1 (now) after
        ' it, so exactly one declaration is archived; strFile starts empty and comes back holding
        ' the path of the file written.
        Assert.Equal(1, frmArchive.ArchiveDeclarations(#1/1/2001#, strFolder, strFile))
        Assert.True(File.Exists(strFile))
        Assert.Equal(0, Rows("ttec_ted_trade_net_message", "OLD1", strCR) + Rows("ttec_ted_header", "OLD1", strCR))
        ' NEW1 keeps both of its rows: 1 + 1 = 2.
        Assert.Equal(2, Rows("ttec_ted_trade_net_message", "NEW1", strCR) + Rows("ttec_ted_header", "NEW1", strCR))
        Assert.Equal(1, CInt(DBHelper.ExecuteScalar("SELECT COUNT(*) FROM ttec_audit_trail WHERE CRNumber = @p0 AND Module_Name = 'Archive'", strCR)))

        Dim frmRestore As New frmRetsore
        frmRestore.DisplayCRNumber = strCR
        frmRestore.DisplayUserID = "U1"
        ' Restore counts the one declaration back, and its original Date_Created of 1/1/2000 comes
        ' back with it.
        Assert.Equal(1, frmRestore.RestoreArchive(strFile))
        Assert.Equal(1, Rows("ttec_ted_header", "OLD1", strCR))
        Assert.Equal(#1/1/2000#, CDate(DBHelper.ExecuteScalar("SELECT Date_Created FROM ttec_ted_trade_net_message WHERE Job_Number = 'OLD1' AND CR_Number = @p0", strCR)))
        ' A declaration already back in the database is not restored twice.
        Assert.Equal(0, frmRestore.RestoreArchive(strFile))
        Assert.Equal(1, Rows("ttec_ted_header", "OLD1", strCR))
    End Sub

    <Fact>
    Public Sub RefusesFilesThatAreNotArchives()
        ' The second file is valid DataSet XML that holds a table with the message table's name,
        ' but the DataSet is named Other, so the refusal does not rest only on the file being
        ' unreadable.
        Dim strText As String = Path.GetTempFileName()
        File.WriteAllText(strText, "not an archive")
        Dim strOther As String = Path.GetTempFileName()
        Dim dsOther As New DataSet("Other")
        dsOther.Tables.Add("ttec_ted_trade_net_message")
        dsOther.WriteXml(strOther, XmlWriteMode.WriteSchema)

        ' This form gets no CR number or user; it must refuse both files without them.
        Dim frmRestore As New frmRetsore
        Assert.True(Refused(frmRestore, strText))
        Assert.True(Refused(frmRestore, strOther))
    End Sub
End Class
