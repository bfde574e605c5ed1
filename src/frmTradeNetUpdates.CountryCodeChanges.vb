' Reads pending country-code changes from the TTEC_COUNTRY_CODE_TEMP staging table and applies
' them to Country records through CountryMgr, for either a SQL Server Express or a SQLite database
' chosen by the registry setting. Rows dated before the cutoff are loaded into a DataSet in
' EffectiveDate order. Each row is then applied as an ADD, UPD or DEL. After each row its staging
' entries are deleted over a fresh connection and the form's progress bar advances one step.
' Database errors are logged only when the user is an administrator, and processing goes on after
' them.
Imports CalnoRix.Windows.Control.Base
Imports CalnoRix.Windows.Control.Base.Others

Imports TradEConnectUC

Imports System.Data.SQLite
Imports System.Data.SqlClient
Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer.Management.Common
Imports Interop.Shell32
Imports System.Management.ManagementObjectSearcher
Imports CalnoRix.ArchiveRestore


Imports CalnoRix.Utilities

Partial Public Class frmTradeNetUpdates
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Applies staged country-code changes whose EffectiveDate is before mdteDateTo, one row at a
    ''' time, and removes each processed row from staging. Returns False when the staging rows
    ''' could not be read.
    ''' </summary>
    Private Function PerformUpdateCountryCode(ByVal mdteDateFrom As Date, ByVal mdteDateTo As Date) As Boolean
        ' Filled by whichever branch matches the database type; it stays without tables when the
        ' type matches neither case or when the read fails before Fill adds a table, and the
        ' function then returns False.
        Dim dtsCountryCode As DataSet
        Dim source As String
        Dim dbconn As SqlConnection
        Dim dbcmd As SqlCommand
        Dim dbda As SqlDataAdapter

        Dim sqliteConn As String
        Dim sqliteCnn As SQLiteConnection
        Dim sqliteCmd As SQLiteCommand
        Dim sqliteDa As SQLiteDataAdapter

        ' The same registry value picks the branch here and again for every per-row delete below,
        ' so both reads and deletes go to one store.
        source = CalnoRixRegReader.getDatabaseType
        dtsCountryCode = New DataSet
        Select Case source
            Case "SQLEXPRESS"
                ' Despite its name, sqliteConn holds the SQL Server connection string in this
                ' branch.
                sqliteConn = CalnoRixRegReader.getConnString(source, "")
                dbconn = New SqlConnection(sqliteConn)
                dbcmd = New SqlCommand
                dbda = New SqlDataAdapter(dbcmd)

                Try
                    dbconn.Open()

                    With dbcmd
                        .Connection = dbconn
                        .CommandTimeout = 120
                        ' Ordering by EffectiveDate applies older changes first, so when one code
                        ' has several rows, the latest-dated one is applied last and its values
                        ' remain.
                        .CommandText = "SELECT * FROM TTEC_COUNTRY_CODE_TEMP  WHERE EffectiveDate < @EffectiveDate ORDER BY EffectiveDate"
                        ' Only the upper bound is used; mdteDateFrom plays no part in the
                        ' selection.
                        .Parameters.AddWithValue("@EffectiveDate", mdteDateTo)
                    End With

                    ' Fill opens no connection of its own here because dbconn is already open;
                    ' Finally closes it and disposes the adapter and command.
                    dbda.Fill(dtsCountryCode)

                Catch ex As Exception
                    ' For users who are not administrators the exception is swallowed silently,
                    ' and the method continues with whatever the DataSet holds.
                    If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                        CalnoRixExceptionEvent.LogNoPrompt(ex)
                    End If
                Finally
                    dbconn.Close()
                    dbda.Dispose()
                    dbcmd.Dispose()
                End Try

            ' Mirrors the SQL Server branch with SQLite types and the same query text, so both
            ' stores select identical rows.
            Case "SQLite"
                sqliteConn = CalnoRixRegReader.getConnString(source, "")
                sqliteCnn = New SQLiteConnection(sqliteConn)
                sqliteCmd = New SQLiteCommand
                sqliteDa = New SQLiteDataAdapter(sqliteCmd)

                Try
                    sqliteCnn.Open()

                    With sqliteCmd
                        .Connection = sqliteCnn
                        .CommandTimeout = 120
                        .CommandText = "SELECT * FROM TTEC_COUNTRY_CODE_TEMP WHERE EffectiveDate < @EffectiveDate ORDER BY EffectiveDate"
                        .Parameters.AddWithValue("@EffectiveDate", mdteDateTo)
                    End With

                    sqliteDa.Fill(dtsCountryCode)

                Catch ex As Exception
                    If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                        CalnoRixExceptionEvent.LogNoPrompt(ex)
                    End If
                Finally
                    sqliteCnn.Close()
                    sqliteDa.Dispose()
                    sqliteCmd.Dispose()
                End Try

        End Select

        ' Both checks are needed: a failed read can leave no table, and a successful one can yield
        ' a table with zero rows, in which case no Country is touched.
        If dtsCountryCode.Tables.Count > 0 Then
            If dtsCountryCode.Tables(0).Rows.Count > 0 Then
                Dim cnt As Integer = 0
                ' Rows are processed from the in-memory copy, so the deletes issued inside the
                ' loop do not change which rows this loop visits.
                For cnt = 0 To dtsCountryCode.Tables(0).Rows.Count - 1

                    Dim objCountry As New Country
                    Dim objCountryMgr As CountryMgr
                    ' The manager is fetched on every iteration, and each row gets its own lookup,
                    ' so changes saved for an earlier row are visible to a later row with the same
                    ' code.
                    objCountryMgr = CountryMgr.GetInstance
                    ' Lookup uses the trimmed code, so staging values padded with spaces still
                    ' match; a code with no record gives Nothing, which the ADD, UPD and DEL cases
                    ' treat differently.
                    objCountry = objCountryMgr.Item(Convert.ToString(dtsCountryCode.Tables(0).Rows(cnt)("Country_Code")).Trim)

                    If Not objCountry Is Nothing Then
                        ' The record is reloaded from the store before use, so UPD keeps current
                        ' stored values for any field it leaves unchanged.
                        objCountry.LoadRecord()
                    End If

                    With dtsCountryCode.Tables(0)
                        ' The operation code is trimmed before matching; any value other than ADD,
                        ' UPD or DEL applies no change, but its staging rows are still deleted
                        ' below.
                        Select Case Trim(.Rows(cnt).Item("OperationCode").ToString)
                            Case "ADD"
                                If Not objCountry Is Nothing Then
                                    ' ADD acts as a replace: an existing record with the same code
                                    ' is deleted and a fresh Country is built, so no old field
                                    ' values carry over.
                                    If objCountry.CountryCode = Convert.ToString(dtsCountryCode.Tables(0).Rows(cnt)("Country_Code")).Trim Then
                                        objCountry.Delete()
                                        objCountry = New Country
                                    End If
                                Else
                                    objCountry = New Country
                                End If

                                With dtsCountryCode.Tables(0).Rows(cnt)
                                    objCountry.CountryCode = Convert.ToString(.Item("Country_Code")).Trim
                                    objCountry.CountryName = Convert.ToString(.Item("Country_Name")).Trim
                                    ' Only the exact string "0" gives False; Convert.ToString
                                    ' turns DBNull into an empty string, so a null indicator is
                                    ' stored as True, and "1", "Y" or "" likewise give True.
                                    If Convert.ToString(.Item("PO_Import_Indicator")) = "0" Then
                                        objCountry.POImportIndicator = False
                                    Else
                                        objCountry.POImportIndicator = True
                                    End If

                                    If Convert.ToString(.Item("PO_Export_Indicator")) = "0" Then
                                        objCountry.POExportIndicator = False
                                    Else
                                        objCountry.POExportIndicator = True
                                    End If

                                    If Convert.ToString(.Item("PO_Both_Indicator")) = "0" Then
                                        objCountry.POBothIndicator = False
                                    Else
                                        objCountry.POBothIndicator = True
                                    End If

                                    objCountry.PODescription = Convert.ToString(.Item("PO_Description")).Trim
                                    ' ReleaseNumber is copied untrimmed, unlike the other text
                                    ' fields.
                                    objCountry.ReleaseNumber = Convert.ToString(.Item("ReleaseNumber"))
                                    ' Both Date.MinValue and CalnoRixConstant.MinDate are stored
                                    ' as CalnoRixConstant.MinDate, so "no date" has a single
                                    ' stored form.
                                    If IsDBNull(.Item("ReleaseDate")) OrElse .Item("ReleaseDate") = Date.MinValue OrElse .Item("ReleaseDate") = CalnoRixConstant.MinDate Then
                                        objCountry.ReleaseDate = CalnoRixConstant.MinDate
                                    Else
                                        objCountry.ReleaseDate = Convert.ToDateTime(.Item("ReleaseDate"))
                                    End If
                                    objCountry.PreviousReleaseNumber = Convert.ToString(.Item("PreviousReleaseNumber")).Trim
                                    If IsDBNull(.Item("PreviousReleaseDate")) OrElse .Item("PreviousReleaseDate") = Date.MinValue OrElse .Item("PreviousReleaseDate") = CalnoRixConstant.MinDate Then
                                        objCountry.PreviousReleaseDate = CalnoRixConstant.MinDate
                                    Else
                                        objCountry.PreviousReleaseDate = Convert.ToDateTime(.Item("PreviousReleaseDate"))
                                    End If
                                    objCountry.ReferenceID = Convert.ToString(.Item("ReferenceID")).Trim
                                    ' No IsDBNull test is needed for EffectiveDate, because the
                                    ' WHERE clause compares it with the cutoff, and rows whose
                                    ' EffectiveDate is NULL fail that comparison and are never
                                    ' selected.
                                    If .Item("EffectiveDate") = Date.MinValue Or .Item("EffectiveDate") = CalnoRixConstant.MinDate Then
                                        objCountry.EffectiveDate = CalnoRixConstant.MinDate
                                    Else
                                        objCountry.EffectiveDate = Convert.ToDateTime(.Item("EffectiveDate"))
                                    End If
                                    ' A null or minimum ExpiryDate is saved as
                                    ' CalnoRixConstant.MinDate, the same single "no date" form
                                    ' used for the release dates.
                                    If IsDBNull(.Item("ExpiryDate")) OrElse .Item("ExpiryDate") = Date.MinValue OrElse .Item("ExpiryDate") = CalnoRixConstant.MinDate Then
                                        objCountry.ExpiryDate = CalnoRixConstant.MinDate
                                    Else
                                        objCountry.ExpiryDate = Convert.ToDateTime(.Item("ExpiryDate"))
                                    End If
                                End With
                                ' Save writes a new record in both ADD paths, whether the code was
                                ' unknown or an existing record was just deleted.
                                objCountry.Save()
                            Case "UPD"

                                ' UPD changes only existing records; a code with no record is
                                ' skipped, although its staging rows are still deleted.
                                If Not objCountry Is Nothing Then
                                    ' Exit Select leaves only the operation Select; the delete and
                                    ' progress step after it still run for this row.
                                    If objCountry.CountryCode Is Nothing Then Exit Select
                                    With dtsCountryCode.Tables(0).Rows(cnt)
                                        objCountry.CountryCode = Convert.ToString(.Item("Country_Code")).Trim
                                        ' Len of the trimmed text is used as the condition, so a
                                        ' blank or null Country_Name keeps the stored name instead
                                        ' of clearing it; for example "  " leaves the name
                                        ' unchanged, and " France " is stored as "France".
                                        If Len(Convert.ToString(.Item("Country_Name")).Trim) Then objCountry.CountryName = Convert.ToString(.Item("Country_Name")).Trim
                                        ' Indicators have no blank guard in UPD, so a null value
                                        ' here turns the stored flag to True, as in ADD.
                                        If Convert.ToString(.Item("PO_Import_Indicator")) = "0" Then
                                            objCountry.POImportIndicator = False
                                        Else
                                            objCountry.POImportIndicator = True
                                        End If

                                        If Convert.ToString(.Item("PO_Export_Indicator")) = "0" Then
                                            objCountry.POExportIndicator = False
                                        Else
                                            objCountry.POExportIndicator = True
                                        End If

                                        If Convert.ToString(.Item("PO_Both_Indicator")) = "0" Then
                                            objCountry.POBothIndicator = False
                                        Else
                                            objCountry.POBothIndicator = True
                                        End If

                                        ' PO_Description follows the same blank-keeps-existing
                                        ' rule as Country_Name; all other fields below are
                                        ' overwritten unconditionally.
                                        If Len(Convert.ToString(.Item("PO_Description")).Trim) Then objCountry.PODescription = Convert.ToString(.Item("PO_Description")).Trim
                                        objCountry.ReleaseNumber = Convert.ToString(.Item("ReleaseNumber"))
                                        If IsDBNull(.Item("ReleaseDate")) OrElse .Item("ReleaseDate") = Date.MinValue OrElse .Item("ReleaseDate") = CalnoRixConstant.MinDate Then
                                            objCountry.ReleaseDate = CalnoRixConstant.MinDate
                                        Else
                                            objCountry.ReleaseDate = Convert.ToDateTime(.Item("ReleaseDate"))
                                        End If
                                        objCountry.PreviousReleaseNumber = Convert.ToString(.Item("PreviousReleaseNumber")).Trim
                                        If IsDBNull(.Item("PreviousReleaseDate")) OrElse .Item("PreviousReleaseDate") = Date.MinValue OrElse .Item("PreviousReleaseDate") = CalnoRixConstant.MinDate Then
                                            objCountry.PreviousReleaseDate = CalnoRixConstant.MinDate
                                        Else
                                            objCountry.PreviousReleaseDate = Convert.ToDateTime(.Item("PreviousReleaseDate"))
                                        End If
                                        objCountry.ReferenceID = Convert.ToString(.Item("ReferenceID")).Trim
                                        ' The date rules match ADD, so a given staging row gives
                                        ' the same stored dates whether it arrives as ADD or UPD.
                                        If .Item("EffectiveDate") = Date.MinValue Or .Item("EffectiveDate") = CalnoRixConstant.MinDate Then
                                            objCountry.EffectiveDate = CalnoRixConstant.MinDate
                                        Else
                                            objCountry.EffectiveDate = Convert.ToDateTime(.Item("EffectiveDate"))
                                        End If
                                        If IsDBNull(.Item("ExpiryDate")) OrElse .Item("ExpiryDate") = Date.MinValue OrElse .Item("ExpiryDate") = CalnoRixConstant.MinDate Then
                                            objCountry.ExpiryDate = CalnoRixConstant.MinDate
                                        Else
                                            objCountry.ExpiryDate = Convert.ToDateTime(.Item("ExpiryDate"))
                                        End If
                                    End With
                                    ' Update, not Save, persists the changes, since the record
                                    ' already exists.
                                    objCountry.Update()
                                End If
                            ' DEL skips unknown codes and records with no CountryCode; either way
                            ' the staging rows are still removed below.
                            Case "DEL"
                                If Not objCountry Is Nothing Then
                                    If objCountry.CountryCode Is Nothing Then Exit Select
                                    objCountry.Delete()
                                End If
                        End Select

                    End With

                    ' A new connection and command are made for each row, so a failed delete for
                    ' one row does not stop the deletes for later rows.
                    Select Case source
                        Case "SQLEXPRESS"
                            sqliteConn = CalnoRixRegReader.getConnString(source, "")
                            dbconn = New SqlConnection(sqliteConn)
                            dbcmd = New SqlCommand

                            Try
                                dbconn.Open()

                                With dbcmd
                                    .Connection = dbconn
                                    .CommandTimeout = 120
                                    ' The delete removes every staging row with this code and
                                    ' operation dated before the cutoff. Rows dated on or after
                                    ' the cutoff stay in staging for a later run.
                                    .CommandText = "DELETE FROM TTEC_COUNTRY_CODE_TEMP WHERE Country_Code = @Country_Code AND OperationCode = @OperationCode AND EffectiveDate < @EffectiveDate"
                                    ' The same cutoff as the read is used, so only rows this run
                                    ' could have selected are removed.
                                    .Parameters.AddWithValue("@EffectiveDate", mdteDateTo)
                                    ' Code and operation are trimmed as in the lookup, so padded
                                    ' values still match. If two rows share code "XX" and
                                    ' operation UPD, both are applied, the first iteration's
                                    ' delete removes both from staging, and the second deletes
                                    ' nothing.
                                    .Parameters.AddWithValue("@Country_Code", Convert.ToString(dtsCountryCode.Tables(0).Rows(cnt)("Country_Code")).Trim)
                                    .Parameters.AddWithValue("@OperationCode", Convert.ToString(dtsCountryCode.Tables(0).Rows(cnt)("OperationCode")).Trim)
                                    ' The result of ExecuteNonQuery is ignored, so deleting zero
                                    ' rows is not treated as an error.
                                    .ExecuteNonQuery()
                                End With

                            Catch ex As Exception
                                ' A failed delete is logged only for administrators and leaves the
                                ' row in staging; since its change was already applied, a later
                                ' run will apply it again.
                                If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                                    CalnoRixExceptionEvent.LogNoPrompt(ex)
                                End If
                            Finally
                                ' Only the connection and command are released here, since this
                                ' branch creates no adapter.
                                dbconn.Close()
                                dbcmd.Dispose()
                            End Try
                        ' Same delete as the SQL Server branch, using SQLite types and the same
                        ' parameter names.
                        Case "SQLite"
                            sqliteConn = CalnoRixRegReader.getConnString(source, "")
                            sqliteCnn = New SQLiteConnection(sqliteConn)
                            sqliteCmd = New SQLiteCommand

                            Try
                                sqliteCnn.Open()

                                With sqliteCmd
                                    .Connection = sqliteCnn
                                    .CommandTimeout = 120
                                    .CommandText = "DELETE FROM TTEC_COUNTRY_CODE_TEMP WHERE Country_Code = @Country_Code AND OperationCode = @OperationCode AND EffectiveDate < @EffectiveDate"
                                    .Parameters.AddWithValue("@EffectiveDate", mdteDateTo)
                                    .Parameters.AddWithValue("@Country_Code", Convert.ToString(dtsCountryCode.Tables(0).Rows(cnt)("Country_Code")).Trim)
                                    .Parameters.AddWithValue("@OperationCode", Convert.ToString(dtsCountryCode.Tables(0).Rows(cnt)("OperationCode")).Trim)
                                    .ExecuteNonQuery()
                                End With

                            Catch ex As Exception
                                If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                                    CalnoRixExceptionEvent.LogNoPrompt(ex)
                                End If
                            Finally
                                sqliteCnn.Close()
                                sqliteCmd.Dispose()
                            End Try
                    End Select

                    ' The progress bar advances once per staging row processed, whatever its
                    ' operation and whether or not the apply or delete succeeded.
                    Me.TradeEProgressBar.PerformStep()
                Next
            End If
        End If
        ' True means the staging read produced a table, even an empty one; it does not report
        ' whether each Save, Update, Delete or staging delete succeeded.
        Return dtsCountryCode.Tables.Count > 0
    End Function

End Class
