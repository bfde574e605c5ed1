' Applies staged international port code changes from a staging table to the port list held by
' InternationalPortMgr, for whichever database type is configured. PerformUpdateInternationalPort
' reads the staging rows due before a cutoff into a DataSet. For each row it looks up the current
' port by trimmed code and applies ADD, UPD or DEL through the entity's Save, Update or Delete. It
' then deletes the matching staging rows on a fresh connection and advances the form's progress
' bar. Both database branches run the same SQL through provider-specific classes, so a change to
' one must be made in the other too.
Imports System.Data.SqlClient
Imports System.Data.SQLite
Imports TradEConnectUC
Imports CalnoRix.Utilities

Partial Public NotInheritable Class frmTradeNetUpdates
    Inherits System.Windows.Forms.Form

#Region "INTERNATIONAL PORT CODE"
    ''' <summary>
    ''' Applies each staged port code change effective before mdteDateTo to the local list, one row
    ''' at a time, and removes each from TTEC_INTERNATIONAL_PORT_CODE_TEMP once it has been applied.
    ''' Returns False when the staging rows could not be read.
    ''' </summary>
    Private Function PerformUpdateInternationalPort(ByVal mdteDateFrom As Date, ByVal mdteDateTo As Date) As Boolean

        ' Only "SQLEXPRESS" and "SQLite" are handled. Any other value skips both branches, leaves
        ' ds with no tables, applies nothing and makes the method return False.
        Dim dataStorageType As String = CalnoRixRegReader.getDatabaseType()
        ' ds is shared by the read, the apply loop and the return value. Its table count is what
        ' tells the caller whether the read succeeded.
        Dim ds As New DataSet

        Select Case dataStorageType
            Case "SQLEXPRESS"
                Dim constr As String = CalnoRixRegReader.getConnString(dataStorageType, "")
                Dim conn As New SqlConnection(constr)
                Dim cmd As New SqlCommand
                Dim da As New SqlDataAdapter(cmd)
                Try
                    conn.Open()
                    With cmd
                        .Connection = conn
                        ' The timeout is in seconds and is the same for the read and for each
                        ' per-row delete below.
                        .CommandTimeout = 120
                        .CommandText = "SELECT * FROM TTEC_INTERNATIONAL_PORT_CODE_TEMP " & _
                                       " WHERE EffectiveDate < @EffectiveDate ORDER BY EffectiveDate"

                        ' mdteDateTo is an exclusive upper bound, since the comparison is strictly
                        ' less than. A row whose EffectiveDate equals the cutoff stays staged for
                        ' a later run.
                        .Parameters.AddWithValue("@EffectiveDate", mdteDateTo)

                    End With
                    ' If Open or Fill throws, control jumps to the Catch before a table is added.
                    ' ds stays empty and the method later returns False instead of raising.
                    da.Fill(ds)

                Catch ex As Exception
                    ' Failures are logged only when the current Windows user is in the
                    ' Administrators role. For anyone else the exception is swallowed with no
                    ' trace, and the caller sees only the False result.
                    If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                        CalnoRixExceptionEvent.LogNoPrompt(ex)
                    End If
                Finally
                    ' The connection was opened explicitly before Fill, so Fill leaves it open and
                    ' it must be closed here. The Finally also runs when Open itself failed.
                    conn.Close()
                    da.Dispose()
                    cmd.Dispose()
                End Try
            ' Mirrors the SQL Server branch with SQLite classes: same query, same parameter name,
            ' same error handling.
            Case "SQLite"
                Dim constr As String = CalnoRixRegReader.getConnString(dataStorageType, "")
                Dim conn As New SQLiteConnection(constr)
                Dim cmd As New SQLiteCommand
                Dim da As New SQLiteDataAdapter(cmd)
                Try
                    conn.Open()
                    With cmd
                        .Connection = conn
                        .CommandTimeout = 120
                        .CommandText = "SELECT * FROM TTEC_INTERNATIONAL_PORT_CODE_TEMP " & _
                                           "WHERE EffectiveDate < @EffectiveDate ORDER BY EffectiveDate"

                        .Parameters.AddWithValue("@EffectiveDate", mdteDateTo)

                    End With
                    da.Fill(ds)

                Catch ex As Exception
                    If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                        CalnoRixExceptionEvent.LogNoPrompt(ex)
                    End If
                Finally
                    conn.Close()
                    da.Dispose()
                    cmd.Dispose()
                End Try

        End Select

        ' Both checks must pass before the loop runs. With no table (failed read) or zero rows
        ' nothing is applied, and the progress bar does not move.
        If ds.Tables.Count > 0 Then
            If ds.Tables(0).Rows.Count > 0 Then
                ' Rows run in EffectiveDate order, so an ADD and a DEL staged for one code apply
                ' in the order they take effect.
                For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                    Dim InternationalPortEntity As InternationalPort
                    ' The manager is fetched on every pass, and the lookup below sees whatever the
                    ' previous row's Save, Update or Delete left in it.
                    Dim InternationalPortCollectionEntity As InternationalPortMgr = InternationalPortMgr.GetInstance()

                    InternationalPortEntity = New InternationalPort
                    ' The lookup uses the trimmed code, so a staged " ABC " finds the entry stored
                    ' as "ABC". The code can return Nothing, and every operation branch below
                    ' tests for that.
                    InternationalPortEntity = InternationalPortCollectionEntity.Item(Convert.ToString(ds.Tables(0).Rows(i)("Port_Code")).Trim())
                    If Not InternationalPortEntity Is Nothing Then
                        ' LoadRecord fills the found entity before any branch reads or changes it.
                        ' A new entity made in the ADD branch is never loaded.
                        InternationalPortEntity.LoadRecord()
                    End If

                    ' The operation code is trimmed before matching. A row whose code matches none
                    ' of ADD, UPD or DEL changes nothing here, but it is still deleted from
                    ' staging and still counted on the progress bar.
                    Select Case Trim(ds.Tables(0).Rows(i)("OperationCode").ToString())
                        Case "ADD"
                            ' An ADD for a code that already exists replaces it: the old entry is
                            ' deleted and a blank entity is filled from the row. So a repeated ADD
                            ' behaves as delete-and-insert, not as a failure.
                            If Not InternationalPortEntity Is Nothing Then
                                If InternationalPortEntity.PortCode = Convert.ToString(ds.Tables(0).Rows(i)("Port_Code")).Trim() Then
                                    InternationalPortEntity.Delete()
                                    InternationalPortEntity = New InternationalPort
                                End If
                            Else
                                InternationalPortEntity = New InternationalPort
                            End If

                            With ds.Tables(0).Rows(i)
                                InternationalPortEntity.PortCode = Convert.ToString(.Item("Port_Code")).Trim()
                                InternationalPortEntity.PortName = Convert.ToString(.Item("Port_Name")).Trim()

                                ' Any value other than the text "0" counts as True. A DBNull
                                ' indicator converts to an empty string, so a null import flag
                                ' sets POImportIndicator to True. The same applies to the export
                                ' and both flags below.
                                If Convert.ToString(.Item("PO_Import_Indicator")) = "0" Then
                                    InternationalPortEntity.POImportIndicator = False
                                Else
                                    InternationalPortEntity.POImportIndicator = True
                                End If

                                If Convert.ToString(.Item("PO_Export_Indicator")) = "0" Then
                                    InternationalPortEntity.POExportIndicator = False
                                Else
                                    InternationalPortEntity.POExportIndicator = True
                                End If

                                If Convert.ToString(.Item("PO_Both_Indicator")) = "0" Then
                                    InternationalPortEntity.POBothIndicator = False
                                Else
                                    InternationalPortEntity.POBothIndicator = True
                                End If

                                InternationalPortEntity.PODescription = Convert.ToString(.Item("PO_Description")).Trim()
                                InternationalPortEntity.ReleaseNumber = Convert.ToString(.Item("ReleaseNumber"))

                                ' Both DateTime.MinValue and CalnoRixConstant.MinDate are stored
                                ' as CalnoRixConstant.MinDate, so later code needs to test only
                                ' that one value for "no date".
                                If IsDBNull(.Item("ReleaseDate")) OrElse .Item("ReleaseDate") = DateTime.MinValue OrElse .Item("ReleaseDate") = CalnoRixConstant.MinDate Then
                                    InternationalPortEntity.ReleaseDate = CalnoRixConstant.MinDate
                                Else
                                    InternationalPortEntity.ReleaseDate = Convert.ToDateTime(.Item("ReleaseDate"))
                                End If

                                InternationalPortEntity.PreviousReleaseNumber = Convert.ToString(.Item("PreviousReleaseNumber")).Trim()

                                If IsDBNull(.Item("PreviousReleaseDate")) OrElse .Item("PreviousReleaseDate") = DateTime.MinValue OrElse .Item("PreviousReleaseDate") = CalnoRixConstant.MinDate Then
                                    InternationalPortEntity.PreviousReleaseDate = CalnoRixConstant.MinDate
                                Else
                                    InternationalPortEntity.PreviousReleaseDate = Convert.ToDateTime(.Item("PreviousReleaseDate"))
                                End If

                                InternationalPortEntity.ReferenceID = Convert.ToString(.Item("ReferenceID")).Trim()

                                If .Item("EffectiveDate") = DateTime.MinValue Or .Item("EffectiveDate") = CalnoRixConstant.MinDate Then
                                    InternationalPortEntity.EffectiveDate = CalnoRixConstant.MinDate
                                Else
                                    InternationalPortEntity.EffectiveDate = Convert.ToDateTime(.Item("EffectiveDate"))
                                End If

                                If IsDBNull(.Item("ExpiryDate")) OrElse .Item("ExpiryDate") = DateTime.MinValue OrElse .Item("ExpiryDate") = CalnoRixConstant.MinDate Then
                                    InternationalPortEntity.ExpiryDate = CalnoRixConstant.MinDate
                                Else
                                    InternationalPortEntity.ExpiryDate = Convert.ToDateTime(.Item("ExpiryDate"))
                                End If
                            End With

                            ' Save persists the freshly filled entity. Its fields are set from the
                            ' staging row only, with none carried over from the entry deleted
                            ' above.
                            InternationalPortEntity.Save()


                        ' An update needs an existing entry with a non-Nothing PortCode. A UPD for
                        ' an unknown code is skipped, yet its staging row is still removed below.
                        Case "UPD"
                            If Not InternationalPortEntity Is Nothing Then
                                If Not InternationalPortEntity.PortCode Is Nothing Then
                                    With ds.Tables(0).Rows(i)

                                        InternationalPortEntity.PortCode = Convert.ToString(.Item("Port_Code")).Trim()

                                        ' Port name and description are overwritten only when the
                                        ' staged value is non-blank after trimming. A blank staged
                                        ' name keeps the current one. The flags, release fields,
                                        ' reference and dates are always overwritten, even when
                                        ' the staged values are empty.
                                        If Len(Convert.ToString(.Item("Port_Name")).Trim) <> 0 Then
                                            InternationalPortEntity.PortName = Convert.ToString(.Item("Port_Name")).Trim()
                                        End If

                                        If Convert.ToString(.Item("PO_Import_Indicator")) = "0" Then
                                            InternationalPortEntity.POImportIndicator = False
                                        Else
                                            InternationalPortEntity.POImportIndicator = True
                                        End If

                                        If Convert.ToString(.Item("PO_Export_Indicator")) = "0" Then
                                            InternationalPortEntity.POExportIndicator = False
                                        Else
                                            InternationalPortEntity.POExportIndicator = True
                                        End If

                                        If Convert.ToString(.Item("PO_Both_Indicator")) = "0" Then
                                            InternationalPortEntity.POBothIndicator = False
                                        Else
                                            InternationalPortEntity.POBothIndicator = True
                                        End If

                                        If Len(Convert.ToString(.Item("PO_Description")).Trim) <> 0 Then
                                            InternationalPortEntity.PODescription = Convert.ToString(.Item("PO_Description")).Trim()
                                        End If

                                        InternationalPortEntity.ReleaseNumber = Convert.ToString(.Item("ReleaseNumber"))

                                        If IsDBNull(.Item("ReleaseDate")) OrElse .Item("ReleaseDate") = DateTime.MinValue OrElse .Item("ReleaseDate") = CalnoRixConstant.MinDate Then
                                            InternationalPortEntity.ReleaseDate = CalnoRixConstant.MinDate
                                        Else
                                            InternationalPortEntity.ReleaseDate = Convert.ToDateTime(.Item("ReleaseDate"))
                                        End If

                                        InternationalPortEntity.PreviousReleaseNumber = Convert.ToString(.Item("PreviousReleaseNumber")).Trim()

                                        If IsDBNull(.Item("PreviousReleaseDate")) OrElse .Item("PreviousReleaseDate") = DateTime.MinValue OrElse .Item("PreviousReleaseDate") = CalnoRixConstant.MinDate Then
                                            InternationalPortEntity.PreviousReleaseDate = CalnoRixConstant.MinDate
                                        Else
                                            InternationalPortEntity.PreviousReleaseDate = Convert.ToDateTime(.Item("PreviousReleaseDate"))
                                        End If

                                        InternationalPortEntity.ReferenceID = Convert.ToString(.Item("ReferenceID")).Trim()

                                        If .Item("EffectiveDate") = DateTime.MinValue Or .Item("EffectiveDate") = CalnoRixConstant.MinDate Then
                                            InternationalPortEntity.EffectiveDate = CalnoRixConstant.MinDate
                                        Else
                                            InternationalPortEntity.EffectiveDate = Convert.ToDateTime(.Item("EffectiveDate"))
                                        End If

                                        If IsDBNull(.Item("ExpiryDate")) OrElse .Item("ExpiryDate") = DateTime.MinValue OrElse .Item("ExpiryDate") = CalnoRixConstant.MinDate Then
                                            InternationalPortEntity.ExpiryDate = CalnoRixConstant.MinDate
                                        Else
                                            InternationalPortEntity.ExpiryDate = Convert.ToDateTime(.Item("ExpiryDate"))
                                        End If

                                    End With

                                    ' Update writes the loaded entity back in place, unlike ADD,
                                    ' which deletes and saves anew.
                                    InternationalPortEntity.Update()

                                End If
                            End If

                        ' A DEL for a code not in the list does nothing, and its staging row is
                        ' removed like any other.
                        Case "DEL"
                            If Not InternationalPortEntity Is Nothing Then
                                If Not InternationalPortEntity.PortCode Is Nothing Then
                                    InternationalPortEntity.Delete()
                                End If
                            End If


                    End Select

                    ' The staging row is removed only after the apply step above returns. An
                    ' exception from Save, Update or Delete escapes the loop and leaves this row
                    ' and every later one staged. The match is on code, operation and the read's
                    ' EffectiveDate cutoff, so staged rows with that pair that are not yet due
                    ' stay for a later run.
                    Select Case dataStorageType
                        Case "SQLEXPRESS"
                            Dim constr As String = CalnoRixRegReader.getConnString(dataStorageType, "")
                            Dim conn As New SqlConnection(constr)
                            Dim cmd As New SqlCommand
                            Try
                                conn.Open()
                                With cmd
                                    .Connection = conn
                                    .CommandTimeout = 120
                                    ' Every staged row with this code and operation that is due
                                    ' before the cutoff is removed, not just the current row. With
                                    ' two due ADD rows for one code, the first pass deletes both
                                    ' from the table. The second still applies from ds, and its
                                    ' delete then matches nothing.
                                    .CommandText = "DELETE FROM ttec_international_port_code_temp " & _
                                                   "WHERE Port_Code = @Port_Code and OperationCode = @OperationCode and EffectiveDate < @EffectiveDate"

                                    ' Code and operation are trimmed the same way as in the lookup
                                    ' and the Select Case. A padded staging value still matches
                                    ' its own row through the table's comparison.
                                    .Parameters.AddWithValue("@Port_Code", Convert.ToString(ds.Tables(0).Rows(i)("Port_Code")).Trim())
                                    .Parameters.AddWithValue("@OperationCode", Convert.ToString(ds.Tables(0).Rows(i)("OperationCode")).Trim())
                                    .Parameters.AddWithValue("@EffectiveDate", mdteDateTo)

                                    .ExecuteNonQuery()

                                End With
                            Catch ex As Exception
                                If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                                    CalnoRixExceptionEvent.LogNoPrompt(ex)
                                End If
                            Finally
                                conn.Close()
                                cmd.Dispose()
                            End Try
                        ' Same per-row delete as the SQL Server branch, using SQLite classes and a
                        ' new connection for each row.
                        Case "SQLite"
                            Dim constr As String = CalnoRixRegReader.getConnString(dataStorageType, "")
                            Dim conn As New SQLiteConnection(constr)
                            Dim cmd As New SQLiteCommand
                            Try
                                conn.Open()
                                With cmd
                                    .Connection = conn
                                    .CommandTimeout = 120
                                    .CommandText = "DELETE FROM ttec_international_port_code_temp " & _
                                                   "WHERE Port_Code = @Port_Code and OperationCode = @OperationCode and EffectiveDate < @EffectiveDate"

                                    .Parameters.AddWithValue("@Port_Code", Convert.ToString(ds.Tables(0).Rows(i)("Port_Code")).Trim())
                                    .Parameters.AddWithValue("@OperationCode", Convert.ToString(ds.Tables(0).Rows(i)("OperationCode")).Trim())
                                    .Parameters.AddWithValue("@EffectiveDate", mdteDateTo)

                                    .ExecuteNonQuery()

                                End With
                            Catch ex As Exception
                                If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                                    CalnoRixExceptionEvent.LogNoPrompt(ex)
                                End If
                            Finally
                                conn.Close()
                                cmd.Dispose()
                            End Try
                    End Select

                    ' The bar advances once per staging row read, whatever the operation did. A
                    ' run of N due rows therefore calls PerformStep N times.
                    Me.TradeEProgressBar.PerformStep()

                Next

            End If
        End If

        ' True means the staging table was read, even if it held no due rows. False means the read
        ' failed or the database type was not recognised. Apply and delete failures inside the
        ' loop do not change this result.
        Return ds.Tables.Count > 0
    End Function
#End Region

End Class
