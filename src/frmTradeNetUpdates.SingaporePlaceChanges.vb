' Applies staged Singapore place-code changes to local place records, and counts pending staged
' rows across six staging tables. Both methods read the database type from the registry and run
' the same SQL against SQL Server Express or SQLite. The update method first reads every staged
' row before a cutoff date, ordered by effective date. For each row it looks up the place through
' the place manager, then applies the ADD, UPD or DEL operation. Next it deletes the matching
' staged rows and steps TradeEProgressBar once, so a caller sizing that bar should allow one step
' per staged row read.
#Region "Imports"
Imports CalnoRix.Utilities
#End Region

Partial Public NotInheritable Class frmTradeNetUpdates
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True when the staging read produced a table, even if that table is empty, and False
    ''' when it produced none; the date range start is not used by this code.
    ''' </summary>
    Private Function PerformUpdateSingaporePlace(ByVal mdteDateFrom As DateTime, ByVal mdteDateTo As DateTime) As Boolean
        Dim myDS As DataSet
        ' Only "SQLEXPRESS" and "SQLite" are handled; any other value runs no query, so myDS keeps
        ' zero tables and the function returns False without touching any record.
        Dim databaseType As String = CalnoRixRegReader.getDatabaseType
        myDS = New DataSet

        Select Case databaseType
            Case "SQLEXPRESS"
                Dim cnstring As String = CalnoRixRegReader.getConnString(databaseType, "")
                Dim cn As SqlClient.SqlConnection = New SqlClient.SqlConnection(cnstring)
                Dim cm As SqlClient.SqlCommand = New SqlClient.SqlCommand
                Dim da As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(cm)
                Try
                    cn.Open()
                    With cm
                        .Connection = cn
                        ' CommandTimeout is in seconds, so a slow read is abandoned after two
                        ' minutes and handled as a failed read.
                        .CommandTimeout = 120
                        ' The cutoff is strictly less than mdteDateTo, so a row effective exactly
                        ' at the cutoff waits for a later run. A NULL EffectiveDate never
                        ' satisfies the comparison, so such rows are never read. Ordering by date
                        ' applies an ADD dated earlier before an UPD dated later for the same
                        ' place.
                        .CommandText = "SELECT * FROM TTEC_SINGAPORE_PLACE_CODE_TEMP " & _
                                       " WHERE EffectiveDate < @EffectiveDate ORDER BY EffectiveDate"
                        .Parameters.AddWithValue("@EffectiveDate", mdteDateTo)
                    End With
                    ' Fill adds a table only when the query succeeds; if Open or the query throws,
                    ' myDS stays without tables and the row loop below is skipped.
                    da.Fill(myDS)

                Catch x As Exception
                    ' The exception is logged only when the current Windows user is an
                    ' administrator; for other users it is swallowed, and in both cases execution
                    ' continues with the empty DataSet.
                    If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then CalnoRixExceptionEvent.LogNoPrompt(x)
                Finally
                    ' Finally releases the connection, adapter and command whether the read
                    ' succeeded or failed.
                    cn.Close()
                    da.Dispose()
                    cm.Dispose()
                End Try

            ' Same query and error handling as the SQL Server branch, through the SQLite provider.
            Case "SQLite"
                Dim cnstring As String = CalnoRixRegReader.getConnString(databaseType, "")
                Dim cn As New SQLite.SQLiteConnection(cnstring)
                Dim cm As New SQLite.SQLiteCommand
                Dim da As New SQLite.SQLiteDataAdapter(cm)
                Try
                    cn.Open()
                    With cm
                        .Connection = cn
                        .CommandTimeout = 120
                        .CommandText = "SELECT * FROM TTEC_SINGAPORE_PLACE_CODE_TEMP" & _
                                       " WHERE EffectiveDate < @EffectiveDate ORDER BY EffectiveDate"
                        .Parameters.AddWithValue("@EffectiveDate", mdteDateTo)
                    End With
                    da.Fill(myDS)

                Catch x As Exception
                    If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then CalnoRixExceptionEvent.LogNoPrompt(x)
                Finally
                    cn.Close()
                    da.Dispose()
                    cm.Dispose()
                End Try
        End Select

            ' An empty or failed read applies nothing; only a failed read returns False.
            If myDS.Tables.Count > 0 Then
                If myDS.Tables(0).Rows.Count > 0 Then

                    Dim i As Integer = 0
                    For i = 0 To myDS.Tables(0).Rows.Count - 1
                        ' The manager is requested again on every iteration, and each place is
                        ' found through its Item lookup by the combined key built next.
                        Dim mySingaporePlaceMgr = TradEConnectUC.SingaporePlaceMgr.GetInstance()

                        Dim mySingaporePlace As New TradEConnectUC.SingaporePlace
                        ' The key is the trimmed short code followed directly by the trimmed place
                        ' code, with no separator; for example "ABC " and " 123" give "ABC123".
                        Dim strPlaceCode As String = String.Concat(Convert.ToString(myDS.Tables(0).Rows(i)("Inhouse_Short_Code")).Trim, Convert.ToString(myDS.Tables(0).Rows(i)("Place_Code")).Trim)
                        ' A key with no matching place gives Nothing, and each operation branch
                        ' below checks for that before using the object.
                        mySingaporePlace = mySingaporePlaceMgr.Item(strPlaceCode)
                        If Not mySingaporePlace Is Nothing Then
                            ' LoadRecord fills the found object from storage before any comparison
                            ' or overwrite, which is what lets UPD keep stored values for blank
                            ' staging fields.
                            mySingaporePlace.LoadRecord()
                        End If

                        ' Codes are trimmed before matching; a code other than ADD, UPD or DEL
                        ' changes no record, but its staged row is still deleted below.
                        Select Case Trim(myDS.Tables(0).Rows(i)("OperationCode").ToString)
                            Case "ADD"
                                If Not mySingaporePlace Is Nothing Then
                                    ' Because the key has no separator, a found place can differ
                                    ' in how the two codes split. Only an exact match on both
                                    ' codes is deleted and replaced by a fresh object, so Save
                                    ' stores a record built only from staging values. Otherwise
                                    ' the found object is kept and overwritten.
                                    If mySingaporePlace.InhouseShortCode = Convert.ToString(myDS.Tables(0).Rows(i)("Inhouse_Short_Code")).Trim And _
                                    mySingaporePlace.PlaceCode = Convert.ToString(myDS.Tables(0).Rows(i)("Place_Code")).Trim Then
                                        mySingaporePlace.Delete()
                                        mySingaporePlace = New TradEConnectUC.SingaporePlace
                                    End If
                                Else
                                    ' No place matches the key, so the row is added as a new
                                    ' object.
                                    mySingaporePlace = New TradEConnectUC.SingaporePlace
                                End If

                                With myDS.Tables(0).Rows(i)
                                    mySingaporePlace.InhouseShortCode = Convert.ToString(.Item("Inhouse_Short_Code")).Trim
                                    mySingaporePlace.PlaceCode = Convert.ToString(.Item("Place_Code")).Trim
                                    mySingaporePlace.PlaceDescription = Convert.ToString(.Item("Place_Description")).Trim
                                    mySingaporePlace.PlaceNameAddress1 = Convert.ToString(.Item("Place_Name_Address_1")).Trim
                                    mySingaporePlace.PlaceNameAddress2 = Convert.ToString(.Item("Place_Name_Address_2")).Trim
                                    mySingaporePlace.PlaceNameAddress3 = Convert.ToString(.Item("Place_Name_Address_3")).Trim
                                    ' A NULL category is stored as an empty string rather than
                                    ' left unset on the new object.
                                    If IsDBNull(.Item("Place_Category")) Then
                                        mySingaporePlace.PlaceCategory = ""
                                    Else
                                        mySingaporePlace.PlaceCategory = Convert.ToString(.Item("Place_Category")).Trim
                                    End If

                                    mySingaporePlace.ReleaseNumber = Convert.ToString(.Item("ReleaseNumber"))

                                    ' Both DateTime.MinValue and CalnoRixConstant.MinDate are
                                    ' stored as CalnoRixConstant.MinDate, so local records carry
                                    ' one "no date" value. The same rule applies to the other
                                    ' three dates.
                                    If IsDBNull(.Item("ReleaseDate")) OrElse .Item("ReleaseDate") = DateTime.MinValue OrElse _
                                        .Item("ReleaseDate") = CalnoRixConstant.MinDate Then
                                        mySingaporePlace.ReleaseDate = CalnoRixConstant.MinDate
                                    Else : mySingaporePlace.ReleaseDate = Convert.ToDateTime(.Item("ReleaseDate"))
                                    End If

                                    mySingaporePlace.PreviousReleaseNumber = Convert.ToString(.Item("PreviousReleaseNumber")).Trim


                                    If IsDBNull(.Item("PreviousReleaseDate")) OrElse .Item("PreviousReleaseDate") = DateTime.MinValue OrElse _
                                    .Item("PreviousReleaseDate") = CalnoRixConstant.MinDate Then
                                        mySingaporePlace.PreviousReleaseDate = CalnoRixConstant.MinDate
                                    Else : mySingaporePlace.PreviousReleaseDate = Convert.ToDateTime(.Item("PreviousReleaseDate"))
                                    End If
                                    mySingaporePlace.ReferenceID = Convert.ToString(.Item("ReferenceID")).Trim

                                    ' EffectiveDate needs no NULL check here, because the staging
                                    ' read only returns rows whose EffectiveDate compared below
                                    ' the cutoff.
                                    If .Item("EffectiveDate") = DateTime.MinValue Or _
                                        .Item("EffectiveDate") = CalnoRixConstant.MinDate Then
                                        mySingaporePlace.EffectiveDate = CalnoRixConstant.MinDate
                                    Else : mySingaporePlace.EffectiveDate = Convert.ToDateTime(.Item("EffectiveDate"))
                                    End If

                                    If IsDBNull(.Item("ExpiryDate")) OrElse .Item("ExpiryDate") = DateTime.MinValue OrElse _
                                    .Item("ExpiryDate") = CalnoRixConstant.MinDate Then
                                        mySingaporePlace.ExpiryDate = CalnoRixConstant.MinDate
                                    Else : mySingaporePlace.ExpiryDate = Convert.ToDateTime(.Item("ExpiryDate"))
                                    End If

                                End With
                                ' Save persists the object prepared by this branch, whether it is
                                ' new or reused; UPD and DEL below call Update and Delete instead.
                                mySingaporePlace.Save()
                            Case "UPD"
                                If Not mySingaporePlace Is Nothing Then
                                    ' A place whose InhouseShortCode is still Nothing after
                                    ' LoadRecord is skipped. Exit Select leaves only this
                                    ' operation Select, so the staged-row delete and progress step
                                    ' below still run.
                                    If mySingaporePlace.InhouseShortCode Is Nothing Then Exit Select
                                    With myDS.Tables(0).Rows(i)
                                    mySingaporePlace.InhouseShortCode = Convert.ToString(.Item("Inhouse_Short_Code")).Trim
                                    mySingaporePlace.PlaceCode = Convert.ToString(.Item("Place_Code")).Trim
                                    If Len(Convert.ToString(.Item("Place_Description")).Trim) <> 0 Then mySingaporePlace.PlaceDescription = Convert.ToString(.Item("Place_Description")).Trim
                                    If Len(Convert.ToString(.Item("Place_Name_Address_1")).Trim) <> 0 Then mySingaporePlace.PlaceNameAddress1 = Convert.ToString(.Item("Place_Name_Address_1")).Trim
                                    If Len(Convert.ToString(.Item("Place_Name_Address_2")).Trim) <> 0 Then mySingaporePlace.PlaceNameAddress2 = Convert.ToString(.Item("Place_Name_Address_2")).Trim
                                    If Len(Convert.ToString(.Item("Place_Name_Address_3")).Trim) <> 0 Then mySingaporePlace.PlaceNameAddress3 = Convert.ToString(.Item("Place_Name_Address_3")).Trim
                                    ' Convert.ToString turns a NULL category into an empty string,
                                    ' so a NULL here also keeps the stored category, unlike ADD,
                                    ' which stores an empty one.
                                    If Not Len(Convert.ToString(.Item("Place_Category")).Trim) = 0 Then
                                        mySingaporePlace.PlaceCategory = Convert.ToString(.Item("Place_Category")).Trim
                                    End If

                                    ' Unlike the text fields above, the release number, reference
                                    ' ID and all four dates are always overwritten, using the same
                                    ' minimum-date rule as ADD.
                                    mySingaporePlace.ReleaseNumber = Convert.ToString(.Item("ReleaseNumber"))

                                    If IsDBNull(.Item("ReleaseDate")) OrElse .Item("ReleaseDate") = DateTime.MinValue OrElse _
                                        .Item("ReleaseDate") = CalnoRixConstant.MinDate Then
                                        mySingaporePlace.ReleaseDate = CalnoRixConstant.MinDate
                                    Else : mySingaporePlace.ReleaseDate = Convert.ToDateTime(.Item("ReleaseDate"))
                                    End If

                                    mySingaporePlace.PreviousReleaseNumber = Convert.ToString(.Item("PreviousReleaseNumber")).Trim


                                    If IsDBNull(.Item("PreviousReleaseDate")) OrElse .Item("PreviousReleaseDate") = DateTime.MinValue OrElse _
                                    .Item("PreviousReleaseDate") = CalnoRixConstant.MinDate Then
                                        mySingaporePlace.PreviousReleaseDate = CalnoRixConstant.MinDate
                                    Else : mySingaporePlace.PreviousReleaseDate = Convert.ToDateTime(.Item("PreviousReleaseDate"))
                                    End If
                                    mySingaporePlace.ReferenceID = Convert.ToString(.Item("ReferenceID")).Trim

                                    If .Item("EffectiveDate") = DateTime.MinValue Or _
                                        .Item("EffectiveDate") = CalnoRixConstant.MinDate Then
                                        mySingaporePlace.EffectiveDate = CalnoRixConstant.MinDate
                                    Else : mySingaporePlace.EffectiveDate = Convert.ToDateTime(.Item("EffectiveDate"))
                                    End If

                                    If IsDBNull(.Item("ExpiryDate")) OrElse .Item("ExpiryDate") = DateTime.MinValue OrElse _
                                    .Item("ExpiryDate") = CalnoRixConstant.MinDate Then
                                        mySingaporePlace.ExpiryDate = CalnoRixConstant.MinDate
                                    Else : mySingaporePlace.ExpiryDate = Convert.ToDateTime(.Item("ExpiryDate"))
                                    End If

                                    End With
                                    ' Update writes the changed fields back to the existing
                                    ' record.
                                    mySingaporePlace.Update()
                                End If
                            Case "DEL"
                                ' A DEL for a place that is not found, or whose short code is
                                ' Nothing, deletes nothing.
                                If Not mySingaporePlace Is Nothing Then
                                    If mySingaporePlace.InhouseShortCode Is Nothing Then Exit Select
                                    mySingaporePlace.Delete()
                                End If
                        End Select


                        ' This cleanup runs for every row read, whatever the operation did, so
                        ' unmatched UPD and DEL rows are also removed from staging.
                        Select Case databaseType
                            Case "SQLEXPRESS"
                                Dim cnstring As String = CalnoRixRegReader.getConnString(databaseType, "")
                                Dim cn As SqlClient.SqlConnection = New SqlClient.SqlConnection(cnstring)
                                Dim cm As SqlClient.SqlCommand = New SqlClient.SqlCommand
                                Try
                                    ' Each row opens and closes its own connection, so a cleanup
                                    ' failure affects only that row.
                                    cn.Open()
                                    With cm
                                        .Connection = cn
                                        .CommandTimeout = 120
                                        ' This matches short code, place code and operation,
                                        ' within the same EffectiveDate cutoff as the read. It
                                        ' removes every staged row before mdteDateTo sharing those
                                        ' three values. Rows already read into myDS are still
                                        ' processed from memory.
                                        .CommandText = "DELETE FROM TTEC_SINGAPORE_PLACE_CODE_TEMP" & _
                                        " WHERE Inhouse_Short_Code = @Inhouse_Short_Code" & _
                                        " AND Place_Code = @Place_Code" & _
                                        " AND OperationCode = @OperationCode" & _
                                        " AND EffectiveDate < @EffectiveDate"
                                        ' The staged row's own values are trimmed before binding,
                                        ' so only staged rows whose stored values equal those
                                        ' trimmed values are removed.
                                        .Parameters.AddWithValue("@Inhouse_Short_Code", Convert.ToString(myDS.Tables(0).Rows(i)("Inhouse_Short_Code")).Trim)
                                        .Parameters.AddWithValue("@Place_Code", Convert.ToString(myDS.Tables(0).Rows(i)("Place_Code")).Trim)
                                        .Parameters.AddWithValue("@OperationCode", Convert.ToString(myDS.Tables(0).Rows(i)("OperationCode")).Trim)
                                        .Parameters.AddWithValue("@EffectiveDate", mdteDateTo)

                                        ' If this delete throws, the error is logged for
                                        ' administrators only, and the loop continues. The staged
                                        ' row remains and is read again on the next run.
                                        .ExecuteNonQuery()
                                    End With
                                Catch x As Exception
                                    If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then CalnoRixExceptionEvent.LogNoPrompt(x)
                                Finally
                                    cn.Close()
                                    cm.Dispose()
                                End Try

                            ' Same delete and error handling as the SQL Server branch, through the
                            ' SQLite provider.
                            Case "SQLite"
                                Dim cnstring As String = CalnoRixRegReader.getConnString(databaseType, "")
                                Dim cn As New SQLite.SQLiteConnection(cnstring)
                                Dim cm As New SQLite.SQLiteCommand
                                Try
                                    cn.Open()
                                    With cm
                                        .Connection = cn
                                        .CommandTimeout = 120
                                        .CommandText = "DELETE FROM TTEC_SINGAPORE_PLACE_CODE_TEMP" & _
                                        " WHERE Inhouse_Short_Code = @Inhouse_Short_Code" & _
                                        " AND Place_Code = @Place_Code" & _
                                        " AND OperationCode = @OperationCode" & _
                                        " AND EffectiveDate < @EffectiveDate"
                                        .Parameters.AddWithValue("@Inhouse_Short_Code", Convert.ToString(myDS.Tables(0).Rows(i)("Inhouse_Short_Code")).Trim)
                                        .Parameters.AddWithValue("@Place_Code", Convert.ToString(myDS.Tables(0).Rows(i)("Place_Code")).Trim)
                                        .Parameters.AddWithValue("@OperationCode", Convert.ToString(myDS.Tables(0).Rows(i)("OperationCode")).Trim)
                                        .Parameters.AddWithValue("@EffectiveDate", mdteDateTo)

                                        .ExecuteNonQuery()
                                    End With
                                Catch x As Exception
                                    If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then CalnoRixExceptionEvent.LogNoPrompt(x)
                                Finally
                                    cn.Close()
                                    cm.Dispose()
                                End Try
                        End Select

                        ' The bar advances once per row in myDS, including rows whose staged copy
                        ' was already removed by an earlier row's delete.
                        TradeEProgressBar.PerformStep()
                    Next
                End If
            End If

        ' Returns False only when the staging rows could not be read.
        Return myDS.Tables.Count > 0
    End Function

    ''' <summary>
    ''' Runs six COUNT queries in one batch and returns their results in a DataSet. Each count
    ''' covers the staged rows dated before dteDateTo in one staging table. Tables(5) holds the
    ''' count of Singapore place rows that PerformUpdateSingaporePlace would read for the same
    ''' cutoff.
    ''' </summary>
    Private Function _IsCUSCOMUpdateAvailable(ByVal dteDateTo As DateTime) As DataSet
        Dim myDS As DataSet
        Dim databaseType As String = CalnoRixRegReader.getDatabaseType
        myDS = New DataSet

        Select Case databaseType
            Case "SQLEXPRESS"
                Dim cnstring As String = CalnoRixRegReader.getConnString(databaseType, "")
                Dim cn As SqlClient.SqlConnection = New SqlClient.SqlConnection(cnstring)
                Dim cm As SqlClient.SqlCommand = New SqlClient.SqlCommand
                Dim da As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(cm)
                Try
                    cn.Open()
                    With cm
                        .Connection = cn
                        ' Two minutes in seconds, as for the update reads; a timeout is handled
                        ' like any other failed query.
                        .CommandTimeout = 120
                        ' The order of the statements fixes the table order: product code links,
                        ' country codes, customs procedure links, HS codes, international ports,
                        ' then Singapore places. All six use the same cutoff parameter.
                        .CommandText = "SELECT COUNT(*) As RecCount FROM TTEC_CASC_PRODUCT_CODE_LINK_HS_TEMP " & _
                                       " WHERE EffectiveDate < @EffectiveDate;" & _
                                       "SELECT COUNT(*) As RecCount FROM ttec_country_code_temp " & _
                                       " WHERE EffectiveDate < @EffectiveDate;" & _
                                        "SELECT COUNT(*) As RecCount FROM ttec_customs_procedure_code_link_hs_temp " & _
                                       " WHERE EffectiveDate < @EffectiveDate;" & _
                                        "SELECT COUNT(*) As RecCount FROM ttec_harmonise_system_code_temp " & _
                                       " WHERE EffectiveDate < @EffectiveDate;" & _
                                        "SELECT COUNT(*) As RecCount FROM ttec_international_port_code_temp " & _
                                       " WHERE EffectiveDate < @EffectiveDate;" & _
                                        "SELECT COUNT(*) As RecCount FROM ttec_singapore_place_code_temp " & _
                                       " WHERE EffectiveDate < @EffectiveDate;"
                        ' One parameter serves all six statements, because each statement refers
                        ' to the same @EffectiveDate name.
                        .Parameters.AddWithValue("@EffectiveDate", dteDateTo)
                    End With
                    ' Fill puts each statement's result in its own table, each with one row and a
                    ' RecCount column, so callers read a count by table position.
                    da.Fill(myDS)

                Catch x As Exception
                    ' On failure the DataSet comes back with no tables, so a caller must check
                    ' Tables.Count before indexing.
                    If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then CalnoRixExceptionEvent.LogNoPrompt(x)
                Finally
                    cn.Close()
                    da.Dispose()
                    cm.Dispose()
                End Try

            ' Same batch of counts through the SQLite provider.
            Case "SQLite"
                Dim cnstring As String = CalnoRixRegReader.getConnString(databaseType, "")
                Dim cn As New SQLite.SQLiteConnection(cnstring)
                Dim cm As New SQLite.SQLiteCommand
                Dim da As New SQLite.SQLiteDataAdapter(cm)
                Try
                    cn.Open()
                    With cm
                        .Connection = cn
                        .CommandTimeout = 120
                        .CommandText = "SELECT COUNT(*) As RecCount FROM TTEC_CASC_PRODUCT_CODE_LINK_HS_TEMP" & _
                                       " WHERE EffectiveDate < @EffectiveDate;" & _
                                       "SELECT COUNT(*) As RecCount FROM ttec_country_code_temp" & _
                                       " WHERE EffectiveDate < @EffectiveDate;" & _
                                        "SELECT COUNT(*) As RecCount FROM ttec_customs_procedure_code_link_hs_temp" & _
                                       " WHERE EffectiveDate < @EffectiveDate;" & _
                                        "SELECT COUNT(*) As RecCount FROM ttec_harmonise_system_code_temp" & _
                                       " WHERE EffectiveDate < @EffectiveDate;" & _
                                        "SELECT COUNT(*) As RecCount FROM ttec_international_port_code_temp" & _
                                       " WHERE EffectiveDate < @EffectiveDate;" & _
                                        "SELECT COUNT(*) As RecCount FROM ttec_singapore_place_code_temp" & _
                                       " WHERE EffectiveDate < @EffectiveDate;"
                        .Parameters.AddWithValue("@EffectiveDate", dteDateTo)
                    End With
                    da.Fill(myDS)

                Catch x As Exception
                    If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then CalnoRixExceptionEvent.LogNoPrompt(x)
                Finally
                    cn.Close()
                    da.Dispose()
                    cm.Dispose()
                End Try
        End Select

        ' The returned DataSet is never Nothing; an unknown database type or a failed query yields
        ' one with zero tables.
        Return myDS
    End Function
End Class
