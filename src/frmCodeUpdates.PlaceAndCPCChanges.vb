' Applies a batch of code-table changes from a DataSet to two kinds of stored records: Singapore
' places, keyed by short code and place code, and customs procedure code links, keyed by short
' code, additional procedure code and customs procedure code. Each update method walks the first
' table row by row and looks the record up through its manager with the trimmed codes joined
' together. If a record is found it is loaded, and the row's OperationCode then picks one action:
' ADD replaces or creates, UPD merges into an existing record, and DEL removes it. A method
' returns True when every row has been handled, and False after the first exception, which is
' logged and stops the rest of the batch. Five delegate types are also declared here; their
' signatures carry progress figures, a cancelled flag, no arguments, or an exception.
Imports System
Imports System.Math
Imports System.Data
Imports Microsoft.Win32
Imports System.Data.SQLite
Imports System.IO.Compression
Imports Newtonsoft
Imports MySql.Data
Imports MySql.Data.MySqlClient
Imports CalnoRix.Utilities.encryptDecrypt
Imports CalnoRix.Utilities
Imports TradEConnectUC
Imports Shell32

Partial Public Class frmCodeUpdates
    Inherits System.Windows.Forms.Form

#Region " Methods: Perform Update "

    ''' <summary>
    ''' Returns True even when the DataSet has no tables or the first table has no rows, because
    ''' there is then nothing to do. Only the first table is read, and any further tables are
    ''' ignored. A Nothing ds throws on the Tables access and ends in the Catch, which gives False.
    ''' Each row is saved or deleted as soon as it is reached, so rows written before a failing row
    ''' stay written.
    ''' </summary>
    Private Function PerformUpdateSingaporePlace(ByVal ds As DataSet) As Boolean
        Try
            If ds.Tables.Count > 0 Then
                If ds.Tables(0).Rows.Count > 0 Then
                    Dim Cnt As Integer = 0
                    Dim objSingaporePlace As SingaporePlace
                    Dim objSingaporePlaceMgr As SingaporePlaceMgr
                    ' Rows are applied one at a time in table order, and each row gets its own
                    ' lookup and load.
                    For Cnt = 0 To ds.Tables(0).Rows.Count - 1
                        objSingaporePlaceMgr = SingaporePlaceMgr.GetInstance()

                        ' A row missing either key code is skipped silently, whatever its
                        ' OperationCode. Convert.ToString turns DBNull into an empty string, so a
                        ' null code counts as blank instead of throwing.
                        If Len(Convert.ToString(ds.Tables(0).Rows(Cnt)("Inhouse_Short_Code")).Trim) <> 0 Then
                            If Len(Convert.ToString(ds.Tables(0).Rows(Cnt)("Place_Code")).Trim) <> 0 Then
                                objSingaporePlace = New SingaporePlace()

                                ' The lookup uses the short code and the place code, the manager's key.
                                objSingaporePlace = objSingaporePlaceMgr.Item(Convert.ToString(ds.Tables(0).Rows(Cnt)("Inhouse_Short_Code")).Trim & Convert.ToString(ds.Tables(0).Rows(Cnt)("Place_Code")).Trim)
                                ' A Nothing result means nothing is stored under these codes.
                                ' Only a found record is loaded, so the fields compared and copied
                                ' below hold stored values.
                                If Not objSingaporePlace Is Nothing Then
                                    objSingaporePlace.LoadRecord()
                                End If

                                ' OperationCode is trimmed before matching, so " UPD " acts as
                                ' UPD. A DBNull code becomes an empty string through ToString and,
                                ' like any value other than ADD, UPD or DEL, leaves the row with
                                ' no effect.
                                Select Case Trim(ds.Tables(0).Rows(Cnt)("OperationCode").ToString)
                                    Case "ADD"
                                        Dim objOldSingaporePlace As SingaporePlace = Nothing
                                        ' If the lookup found a record whose codes do not both
                                        ' equal the row's, that record is neither replaced nor
                                        ' deleted: the row's values are written over the found
                                        ' object and it is saved. The field check is needed
                                        ' because the joined key cannot tell short code "AB" with
                                        ' place code "C" from short code "A" with place code "BC";
                                        ' both give the lookup string "ABC".
                                        If Not objSingaporePlace Is Nothing Then
                                            ' ADD replaces rather than duplicates. A stored record
                                            ' whose short code and place code both match the row
                                            ' is deleted and then rebuilt from the row.
                                            If objSingaporePlace.InhouseShortCode = Convert.ToString(ds.Tables(0).Rows(Cnt)("Inhouse_Short_Code")).Trim And objSingaporePlace.PlaceCode = Convert.ToString(ds.Tables(0).Rows(Cnt)("Place_Code")).Trim Then
                                                ' The matched record is set aside so it can be
                                                ' deleted later, and a blank object takes its place
                                                ' to receive the row's values.
                                                objOldSingaporePlace = objSingaporePlace
                                                objSingaporePlace = New SingaporePlace()
                                            End If
                                        Else
                                            objSingaporePlace = New SingaporePlace()
                                        End If

                                        ' ADD copies every column, blank or not, so a field left
                                        ' empty in the row becomes empty in the new record. UPD
                                        ' below treats blank text differently.
                                        With ds.Tables(0).Rows(Cnt)
                                            objSingaporePlace.InhouseShortCode = Convert.ToString(.Item("Inhouse_Short_Code")).Trim
                                            objSingaporePlace.PlaceCode = Convert.ToString(.Item("Place_Code")).Trim
                                            objSingaporePlace.PlaceDescription = Convert.ToString(.Item("Place_Description")).Trim
                                            objSingaporePlace.PlaceNameAddress1 = Convert.ToString(.Item("Place_Name_Address_1")).Trim
                                            objSingaporePlace.PlaceNameAddress2 = Convert.ToString(.Item("Place_Name_Address_2")).Trim
                                            objSingaporePlace.PlaceNameAddress3 = Convert.ToString(.Item("Place_Name_Address_3")).Trim
                                            ' Only Place_Category has an explicit DBNull check
                                            ' here. The other text columns rely on
                                            ' Convert.ToString returning an empty string for
                                            ' DBNull, which gives the same empty result.
                                            If IsDBNull(.Item("Place_Category")) Then
                                                objSingaporePlace.PlaceCategory = ""
                                            Else
                                                objSingaporePlace.PlaceCategory = Convert.ToString(.Item("Place_Category")).Trim
                                            End If
                                            ' ReleaseNumber is the one text field copied without
                                            ' Trim, so any spaces around it in the row are kept.
                                            objSingaporePlace.ReleaseNumber = Convert.ToString(.Item("ReleaseNumber"))
                                            ' A value equal to the default date (#12:00:00 AM#, 1
                                            ' January year 1 at midnight) or to
                                            ' CalnoRixConstant.MinDate is stored as
                                            ' CalnoRixConstant.MinDate, so both forms of "no date"
                                            ' end up as one stored value. Any other value goes
                                            ' through Convert.ToDateTime. The same rule is used
                                            ' for every date field below.
                                            If IsDBNull(.Item("ReleaseDate")) OrElse (.Item("ReleaseDate") = #12:00:00 AM# Or .Item("ReleaseDate") = CalnoRixConstant.MinDate) Then
                                                objSingaporePlace.ReleaseDate = CalnoRixConstant.MinDate
                                            Else
                                                ' This branch is reached only for a non-null value
                                                ' that matches neither empty date. OrElse stops
                                                ' after IsDBNull, so a DBNull never reaches the
                                                ' equality tests. Convert.ToDateTime throws for a
                                                ' value it cannot read as a date, and that ends the
                                                ' whole batch through the Catch.
                                                objSingaporePlace.ReleaseDate = Convert.ToDateTime(.Item("ReleaseDate"))
                                            End If
                                            objSingaporePlace.PreviousReleaseNumber = Convert.ToString(.Item("PreviousReleaseNumber")).Trim
                                            If IsDBNull(.Item("PreviousReleaseDate")) OrElse (.Item("PreviousReleaseDate") = #12:00:00 AM# Or .Item("PreviousReleaseDate") = CalnoRixConstant.MinDate) Then
                                                objSingaporePlace.PreviousReleaseDate = CalnoRixConstant.MinDate
                                            Else
                                                objSingaporePlace.PreviousReleaseDate = Convert.ToDateTime(.Item("PreviousReleaseDate"))
                                            End If
                                            objSingaporePlace.ReferenceID = Convert.ToString(.Item("ReferenceID")).Trim
                                            If IsDBNull(.Item("EffectiveDate")) OrElse (.Item("EffectiveDate") = #12:00:00 AM# Or .Item("EffectiveDate") = CalnoRixConstant.MinDate) Then
                                                objSingaporePlace.EffectiveDate = CalnoRixConstant.MinDate
                                            Else
                                                objSingaporePlace.EffectiveDate = Convert.ToDateTime(.Item("EffectiveDate"))
                                            End If
                                            If IsDBNull(.Item("ExpiryDate")) OrElse (.Item("ExpiryDate") = #12:00:00 AM# Or .Item("ExpiryDate") = CalnoRixConstant.MinDate) Then
                                                objSingaporePlace.ExpiryDate = CalnoRixConstant.MinDate
                                            Else
                                                objSingaporePlace.ExpiryDate = Convert.ToDateTime(.Item("ExpiryDate"))
                                            End If
                                        End With
                                        ' The old record is deleted only after every column of the
                                        ' row has been read and converted. A row with an
                                        ' unreadable date therefore throws before anything stored
                                        ' is removed. Delete runs before Save, so the replacement
                                        ' is written after the old record with the same codes has
                                        ' been removed.
                                        If Not objOldSingaporePlace Is Nothing Then
                                            objOldSingaporePlace.Delete()
                                        End If
                                        objSingaporePlace.Save()
                                    ' UPD needs an existing record. A row whose codes are not
                                    ' stored, or whose loaded record has no short code, is
                                    ' skipped, so UPD never creates a record.
                                    Case "UPD"
                                        If Not objSingaporePlace Is Nothing Then
                                            If objSingaporePlace.InhouseShortCode Is Nothing = False Then
                                                With ds.Tables(0).Rows(Cnt)
                                                    objSingaporePlace.InhouseShortCode = Convert.ToString(.Item("Inhouse_Short_Code")).Trim
                                                    objSingaporePlace.PlaceCode = Convert.ToString(.Item("Place_Code")).Trim
                                                    ' Blank text in the row keeps the stored value
                                                    ' instead of clearing it. A DBNull Place_Category
                                                    ' converts to an empty string and is skipped the
                                                    ' same way. For example, a row with an empty
                                                    ' Place_Name_Address_2 leaves the stored second
                                                    ' address line as it was. UPD therefore cannot write
                                                    ' an empty value to these five text fields, while
                                                    ' ADD can.
                                                    If Len(Convert.ToString(.Item("Place_Description")).Trim) <> 0 Then
                                                        objSingaporePlace.PlaceDescription = Convert.ToString(.Item("Place_Description")).Trim
                                                    End If
                                                    If Len(Convert.ToString(.Item("Place_Name_Address_1")).Trim) <> 0 Then
                                                        objSingaporePlace.PlaceNameAddress1 = Convert.ToString(.Item("Place_Name_Address_1")).Trim
                                                    End If
                                                    If Len(Convert.ToString(.Item("Place_Name_Address_2")).Trim) <> 0 Then
                                                        objSingaporePlace.PlaceNameAddress2 = Convert.ToString(.Item("Place_Name_Address_2")).Trim
                                                    End If
                                                    If Len(Convert.ToString(.Item("Place_Name_Address_3")).Trim) <> 0 Then
                                                        objSingaporePlace.PlaceNameAddress3 = Convert.ToString(.Item("Place_Name_Address_3")).Trim
                                                    End If
                                                    If Len(Convert.ToString(.Item("Place_Category")).Trim) <> 0 Then
                                                        objSingaporePlace.PlaceCategory = Convert.ToString(.Item("Place_Category")).Trim
                                                    End If
                                                    ' Unlike the text fields above, the release number,
                                                    ' previous release number, reference ID and all four
                                                    ' dates are always overwritten, blank or not. An
                                                    ' empty or null date in the row resets the stored
                                                    ' date to CalnoRixConstant.MinDate.
                                                    objSingaporePlace.ReleaseNumber = Convert.ToString(.Item("ReleaseNumber"))
                                                    If IsDBNull(.Item("ReleaseDate")) OrElse (.Item("ReleaseDate") = #12:00:00 AM# Or .Item("ReleaseDate") = CalnoRixConstant.MinDate) Then
                                                        objSingaporePlace.ReleaseDate = CalnoRixConstant.MinDate
                                                    Else
                                                        objSingaporePlace.ReleaseDate = Convert.ToDateTime(.Item("ReleaseDate"))
                                                    End If
                                                    objSingaporePlace.PreviousReleaseNumber = Convert.ToString(.Item("PreviousReleaseNumber")).Trim
                                                    If IsDBNull(.Item("PreviousReleaseDate")) OrElse (.Item("PreviousReleaseDate") = #12:00:00 AM# Or .Item("PreviousReleaseDate") = CalnoRixConstant.MinDate) Then
                                                        objSingaporePlace.PreviousReleaseDate = CalnoRixConstant.MinDate
                                                    Else
                                                        objSingaporePlace.PreviousReleaseDate = Convert.ToDateTime(.Item("PreviousReleaseDate"))
                                                    End If
                                                    objSingaporePlace.ReferenceID = Convert.ToString(.Item("ReferenceID")).Trim
                                                    If IsDBNull(.Item("EffectiveDate")) OrElse (.Item("EffectiveDate") = #12:00:00 AM# Or .Item("EffectiveDate") = CalnoRixConstant.MinDate) Then
                                                        objSingaporePlace.EffectiveDate = CalnoRixConstant.MinDate
                                                    Else
                                                        objSingaporePlace.EffectiveDate = Convert.ToDateTime(.Item("EffectiveDate"))
                                                    End If
                                                    If IsDBNull(.Item("ExpiryDate")) OrElse (.Item("ExpiryDate") = #12:00:00 AM# Or .Item("ExpiryDate") = CalnoRixConstant.MinDate) Then
                                                        objSingaporePlace.ExpiryDate = CalnoRixConstant.MinDate
                                                    Else
                                                        objSingaporePlace.ExpiryDate = Convert.ToDateTime(.Item("ExpiryDate"))
                                                    End If
                                                End With
                                                ' Update is called with no arguments here, while the
                                                ' customs procedure link's Update below is given its
                                                ' three codes.
                                                objSingaporePlace.Update()
                                            End If
                                        End If
                                    ' DEL removes the loaded record and reads no column besides
                                    ' the codes and OperationCode. Like UPD, it does nothing when
                                    ' the codes are not stored or the loaded record has no short
                                    ' code.
                                    Case "DEL"
                                        If Not objSingaporePlace Is Nothing Then
                                            If objSingaporePlace.InhouseShortCode Is Nothing = False Then
                                                objSingaporePlace.Delete()
                                            End If
                                        End If
                                End Select
                            End If
                        End If
                    Next Cnt

                End If
            End If
            ' Reached after every row has been handled, or straight away when there is no table or
            ' no row.
            Return True
        Catch ex As Exception
            ' Only a user in the Windows Administrator role gets the exception logged, and no
            ' prompt is shown. Every failure goes to the error database and False is returned.
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRixExceptionEvent.LogNoPrompt(ex)
            End If
            TradEConnectDC.ErrorDatabase.LogException(ex)
            ' False tells the caller the batch stopped part-way. Rows before the failing one have
            ' already been saved, updated or deleted, and nothing here undoes them.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Follows the same row-by-row pattern as the place update, with a three-part key and a single
    ''' Description text field. The same rules on empty input, DBNull, empty dates, operation codes
    ''' and failure apply.
    ''' </summary>
    Private Function PerformUpdateCustomsProcedureCode(ByVal ds As DataSet) As Boolean
        Try
            If ds.Tables.Count > 0 Then
                If ds.Tables(0).Rows.Count > 0 Then
                    Dim Cnt As Integer = 0
                    Dim objCustomsProcedureCodeLinkHS As CustomsProcedureCodeLinkHS
                    Dim objCustomsProcedureCodeMgr As CustomsProcedureCodeMgr
                    For Cnt = 0 To ds.Tables(0).Rows.Count - 1
                        objCustomsProcedureCodeLinkHS = New CustomsProcedureCodeLinkHS
                        objCustomsProcedureCodeMgr = CustomsProcedureCodeMgr.GetInstance()

                        ' All three codes must be non-blank after trimming. A row missing any one
                        ' of them is skipped silently, whatever its OperationCode.
                        If Len(Convert.ToString(ds.Tables(0).Rows(Cnt)("Inhouse_Short_Code")).Trim) <> 0 Then
                            If Len(Convert.ToString(ds.Tables(0).Rows(Cnt)("AdditionalProcedureCode")).Trim) <> 0 Then
                                If Len(Convert.ToString(ds.Tables(0).Rows(Cnt)("CustomsProcedureCode")).Trim) <> 0 Then

                                    ' The lookup uses the three codes, the manager's key.
                                    objCustomsProcedureCodeLinkHS = objCustomsProcedureCodeMgr.Item(Convert.ToString(ds.Tables(0).Rows(Cnt)("Inhouse_Short_Code")).Trim & Convert.ToString(ds.Tables(0).Rows(Cnt)("AdditionalProcedureCode")).Trim & Convert.ToString(ds.Tables(0).Rows(Cnt)("CustomsProcedureCode")).Trim)
                                    ' Only a found link is loaded, so the key comparison under ADD
                                    ' and the merge under UPD work against stored values.
                                    If Not objCustomsProcedureCodeLinkHS Is Nothing Then
                                        objCustomsProcedureCodeLinkHS.LoadRecord()
                                    End If

                                    Select Case Trim(ds.Tables(0).Rows(Cnt)("OperationCode").ToString)
                                        Case "ADD"
                                            Dim objOldCustomsProcedureCodeLinkHS As CustomsProcedureCodeLinkHS = Nothing
                                            ' When the found link's three codes do not all equal
                                            ' the row's, the row's values are written over that
                                            ' found object and it is saved, and nothing is
                                            ' deleted. With a three-part joined key, "A" & "BC" &
                                            ' "D" and "AB" & "C" & "D" give the same lookup
                                            ' string, which is why the three fields are compared
                                            ' one by one.
                                            If Not objCustomsProcedureCodeLinkHS Is Nothing Then
                                                ' ADD deletes the stored record and starts a fresh
                                                ' one only when all three keys match the row.
                                                If objCustomsProcedureCodeLinkHS.InhouseShortCode = Convert.ToString(ds.Tables(0).Rows(Cnt)("Inhouse_Short_Code")).Trim And objCustomsProcedureCodeLinkHS.AdditionalProcedureCode = Convert.ToString(ds.Tables(0).Rows(Cnt)("AdditionalProcedureCode")).Trim And objCustomsProcedureCodeLinkHS.CustomsProcedureCode = Convert.ToString(ds.Tables(0).Rows(Cnt)("CustomsProcedureCode")).Trim Then
                                                    objOldCustomsProcedureCodeLinkHS = objCustomsProcedureCodeLinkHS
                                                    objCustomsProcedureCodeLinkHS = New CustomsProcedureCodeLinkHS
                                                End If
                                            Else
                                                objCustomsProcedureCodeLinkHS = New CustomsProcedureCodeLinkHS
                                            End If

                                            ' As with places, ADD writes every column, so a blank
                                            ' Description in the row becomes an empty Description
                                            ' on the record.
                                            With ds.Tables(0).Rows(Cnt)
                                                objCustomsProcedureCodeLinkHS.InhouseShortCode = Convert.ToString(.Item("Inhouse_Short_Code")).Trim
                                                objCustomsProcedureCodeLinkHS.AdditionalProcedureCode = Convert.ToString(.Item("AdditionalProcedureCode")).Trim
                                                objCustomsProcedureCodeLinkHS.CustomsProcedureCode = Convert.ToString(.Item("CustomsProcedureCode")).Trim
                                                objCustomsProcedureCodeLinkHS.Description = Convert.ToString(.Item("Description")).Trim
                                                ' ReleaseNumber is again copied without Trim, unlike
                                                ' the other text fields.
                                                objCustomsProcedureCodeLinkHS.ReleaseNumber = Convert.ToString(.Item("ReleaseNumber"))
                                                If IsDBNull(.Item("ReleaseDate")) OrElse (.Item("ReleaseDate") = #12:00:00 AM# Or .Item("ReleaseDate") = CalnoRixConstant.MinDate) Then
                                                    objCustomsProcedureCodeLinkHS.ReleaseDate = CalnoRixConstant.MinDate
                                                Else
                                                    objCustomsProcedureCodeLinkHS.ReleaseDate = Convert.ToDateTime(.Item("ReleaseDate"))
                                                End If
                                                objCustomsProcedureCodeLinkHS.PreviousReleaseNumber = Convert.ToString(.Item("PreviousReleaseNumber")).Trim
                                                If IsDBNull(.Item("PreviousReleaseDate")) OrElse (.Item("PreviousReleaseDate") = #12:00:00 AM# Or .Item("PreviousReleaseDate") = CalnoRixConstant.MinDate) Then
                                                    objCustomsProcedureCodeLinkHS.PreviousReleaseDate = CalnoRixConstant.MinDate
                                                Else
                                                    objCustomsProcedureCodeLinkHS.PreviousReleaseDate = Convert.ToDateTime(.Item("PreviousReleaseDate"))
                                                End If
                                                objCustomsProcedureCodeLinkHS.ReferenceID = Convert.ToString(.Item("ReferenceID")).Trim
                                                If IsDBNull(.Item("EffectiveDate")) OrElse (.Item("EffectiveDate") = #12:00:00 AM# Or .Item("EffectiveDate") = CalnoRixConstant.MinDate) Then
                                                    objCustomsProcedureCodeLinkHS.EffectiveDate = CalnoRixConstant.MinDate
                                                Else
                                                    objCustomsProcedureCodeLinkHS.EffectiveDate = Convert.ToDateTime(.Item("EffectiveDate"))
                                                End If
                                                If IsDBNull(.Item("ExpiryDate")) OrElse (.Item("ExpiryDate") = #12:00:00 AM# Or .Item("ExpiryDate") = CalnoRixConstant.MinDate) Then
                                                    objCustomsProcedureCodeLinkHS.ExpiryDate = CalnoRixConstant.MinDate
                                                Else
                                                    objCustomsProcedureCodeLinkHS.ExpiryDate = Convert.ToDateTime(.Item("ExpiryDate"))
                                                End If
                                            End With
                                            ' The stored link is deleted only after all of the
                                            ' row's columns have been converted, so a bad date in
                                            ' the row throws before the old record is removed.
                                            If Not objOldCustomsProcedureCodeLinkHS Is Nothing Then
                                                objOldCustomsProcedureCodeLinkHS.Delete()
                                            End If
                                            objCustomsProcedureCodeLinkHS.Save()
                                        ' UPD changes only a link that is already stored and whose
                                        ' loaded short code is set. A row for codes that are not
                                        ' stored adds nothing.
                                        Case "UPD"
                                            If Not objCustomsProcedureCodeLinkHS Is Nothing Then
                                                If objCustomsProcedureCodeLinkHS.InhouseShortCode Is Nothing = False Then
                                                    With ds.Tables(0).Rows(Cnt)
                                                        objCustomsProcedureCodeLinkHS.InhouseShortCode = Convert.ToString(.Item("Inhouse_Short_Code")).Trim
                                                        objCustomsProcedureCodeLinkHS.AdditionalProcedureCode = Convert.ToString(.Item("AdditionalProcedureCode")).Trim
                                                        objCustomsProcedureCodeLinkHS.CustomsProcedureCode = Convert.ToString(.Item("CustomsProcedureCode")).Trim
                                                        ' Description is the only field that a blank row
                                                        ' value leaves unchanged. The release, reference and
                                                        ' date fields are overwritten even when they are
                                                        ' empty, and empty dates become
                                                        ' CalnoRixConstant.MinDate.
                                                        If Len(Convert.ToString(.Item("Description")).Trim) <> 0 Then
                                                            objCustomsProcedureCodeLinkHS.Description = Convert.ToString(.Item("Description")).Trim
                                                        End If
                                                        objCustomsProcedureCodeLinkHS.ReleaseNumber = Convert.ToString(.Item("ReleaseNumber"))
                                                        If IsDBNull(.Item("ReleaseDate")) OrElse (.Item("ReleaseDate") = #12:00:00 AM# Or .Item("ReleaseDate") = CalnoRixConstant.MinDate) Then
                                                            objCustomsProcedureCodeLinkHS.ReleaseDate = CalnoRixConstant.MinDate
                                                        Else
                                                            objCustomsProcedureCodeLinkHS.ReleaseDate = Convert.ToDateTime(.Item("ReleaseDate"))
                                                        End If
                                                        objCustomsProcedureCodeLinkHS.PreviousReleaseNumber = Convert.ToString(.Item("PreviousReleaseNumber")).Trim
                                                        If IsDBNull(.Item("PreviousReleaseDate")) OrElse (.Item("PreviousReleaseDate") = #12:00:00 AM# Or .Item("PreviousReleaseDate") = CalnoRixConstant.MinDate) Then
                                                            objCustomsProcedureCodeLinkHS.PreviousReleaseDate = CalnoRixConstant.MinDate
                                                        Else
                                                            objCustomsProcedureCodeLinkHS.PreviousReleaseDate = Convert.ToDateTime(.Item("PreviousReleaseDate"))
                                                        End If
                                                        objCustomsProcedureCodeLinkHS.ReferenceID = Convert.ToString(.Item("ReferenceID")).Trim
                                                        If IsDBNull(.Item("EffectiveDate")) OrElse (.Item("EffectiveDate") = #12:00:00 AM# Or .Item("EffectiveDate") = CalnoRixConstant.MinDate) Then
                                                            objCustomsProcedureCodeLinkHS.EffectiveDate = CalnoRixConstant.MinDate
                                                        Else
                                                            objCustomsProcedureCodeLinkHS.EffectiveDate = Convert.ToDateTime(.Item("EffectiveDate"))
                                                        End If
                                                        If IsDBNull(.Item("ExpiryDate")) OrElse (.Item("ExpiryDate") = #12:00:00 AM# Or .Item("ExpiryDate") = CalnoRixConstant.MinDate) Then
                                                            objCustomsProcedureCodeLinkHS.ExpiryDate = CalnoRixConstant.MinDate
                                                        Else
                                                            objCustomsProcedureCodeLinkHS.ExpiryDate = Convert.ToDateTime(.Item("ExpiryDate"))
                                                        End If
                                                    End With
                                                    ' The keys passed are the ones just copied from the
                                                    ' row.
                                                    objCustomsProcedureCodeLinkHS.Update(objCustomsProcedureCodeLinkHS.InhouseShortCode, objCustomsProcedureCodeLinkHS.AdditionalProcedureCode, objCustomsProcedureCodeLinkHS.CustomsProcedureCode)
                                                End If
                                            End If
                                        Case "DEL"
                                            If Not objCustomsProcedureCodeLinkHS Is Nothing Then
                                                If objCustomsProcedureCodeLinkHS.InhouseShortCode Is Nothing = False Then
                                                    ' DEL of codes that are not stored is ignored.
                                                    objCustomsProcedureCodeLinkHS.Delete()
                                                End If
                                            End If
                                    End Select
                                End If
                            End If
                        End If
                    Next Cnt

                End If
            End If
            Return True
        Catch ex As Exception
            ' Logging follows the same rule as for places: administrators only, with no prompt,
            ' and the error database for everyone.
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRixExceptionEvent.LogNoPrompt(ex)
            End If
            TradEConnectDC.ErrorDatabase.LogException(ex)
            ' Returning False leaves the earlier rows applied, just as in the place update.
            Return False
        End Try
    End Function

#End Region

#Region " Delegates "

    ''' <summary>
    ''' A delegate type declares only a signature. A handler for ChangeTextsSafe must take four
    ''' values in the order length, position, percent, speed, with the types Long, Integer, Integer,
    ''' Double.
    ''' </summary>
    Public Delegate Sub ChangeTextsSafe(ByVal length As Long, ByVal position As Integer, ByVal percent As Integer, ByVal speed As Double)
    ''' <summary>
    ''' Handlers of this type receive one Boolean, named cancelled, and return nothing.
    ''' </summary>
    Public Delegate Sub DownloadCompleteSafe(ByVal cancelled As Boolean)
    ''' <summary>
    ''' The cancel and complete handler types take no arguments, so a handler learns nothing beyond
    ''' the fact that it was called.
    ''' </summary>
    Public Delegate Sub FileDownloadCancelEventHandler()
    Public Delegate Sub FileDownloadCompleteEventHandler()
    ''' <summary>
    ''' The Exception itself is passed, so a handler can read the failure's type and message.
    ''' </summary>
    Public Delegate Sub FileDownloadFailedEventHandler(ByVal ex As Exception)

#End Region

End Class
