Option Explicit On

Imports CalnoRix.Utilities.CalnoRixConstant

Partial Public Class frmCodeUpdates
    Inherits System.Windows.Forms.Form

#Region "Code"

    ''' <summary>
    ''' Routes the incoming rows to the update routine for the named code table. An unrecognised
    ''' table name does nothing. CountryCode and PortCode pass their table through
    ''' fn_RemoveDuplicateDataTable, keyed on Country_Code or Port_Code, and it is LDT_Temp, not
    ''' LDT_Table, that goes into the DataSet.
    ''' </summary>
    Private Function fn_PerformExecuteOperation( _
                                            ByVal vstrTable As String, _
                                            ByVal LDT_Table As DataTable _
                                              ) As Boolean

        ' Each call gets a fresh DataSet, and its first table is the one each update routine
        ' reads.
        Dim LDS_Initiate As DataSet
        Dim LDT_Temp As Data.DataTable

        LDS_Initiate = New DataSet
        LDT_Temp = New DataTable
        Select Case vstrTable
            Case "CASCProductCode"
                LDT_Table.DefaultView.Sort = "Inhouse_Short_Code ASC"
                ' AcceptChanges marks every row Unchanged before the table is handed on, so no
                ' added or modified row states reach the update routine.
                LDT_Table.AcceptChanges()
                ' DataSet.Tables.Add throws if the table already belongs to another DataSet, so
                ' LDT_Table must be free of any DataSet when passed in.
                LDS_Initiate.Tables.Add(LDT_Table)
                ' The routine's True or False becomes this function's result.
                fn_PerformExecuteOperation = PerformUpdateCASCCode(LDS_Initiate)
            Case "CountryCode"
                fn_RemoveDuplicateDataTable(LDT_Table, "Country_Code", LDT_Temp)
                ' LDT_Temp starts empty, so it is only as full as fn_RemoveDuplicateDataTable
                ' leaves it.
                LDS_Initiate.Tables.Add(LDT_Temp)
                fn_PerformExecuteOperation = PerformUpdateCountryCode(LDS_Initiate)
            Case "PortCode"
                fn_RemoveDuplicateDataTable(LDT_Table, "Port_Code", LDT_Temp)
                LDS_Initiate.Tables.Add(LDT_Temp)
                fn_PerformExecuteOperation = PerformUpdateInternationalPort(LDS_Initiate)
            Case "HSCode"
                ' HSCode, CustomsProcedureCode and SGPlaceCode take the same path as
                ' CASCProductCode, each sorting on its own key column.
                LDT_Table.DefaultView.Sort = "HS_Code ASC"
                LDT_Table.AcceptChanges()
                LDS_Initiate.Tables.Add(LDT_Table)
                fn_PerformExecuteOperation = PerformUpdateHSCode(LDS_Initiate)
            Case "CustomsProcedureCode"
                LDT_Table.DefaultView.Sort = "Inhouse_Short_Code ASC"
                LDT_Table.AcceptChanges()
                LDS_Initiate.Tables.Add(LDT_Table)
                fn_PerformExecuteOperation = PerformUpdateCustomsProcedureCode(LDS_Initiate)
            Case "SGPlaceCode"
                LDT_Table.DefaultView.Sort = "Place_Code ASC"
                LDT_Table.AcceptChanges()
                LDS_Initiate.Tables.Add(LDT_Table)
                fn_PerformExecuteOperation = PerformUpdateSingaporePlace(LDS_Initiate)
            ' An unmatched table name leaves the result at False, the Boolean default.
            Case Else

        End Select

        ' Dropping this reference does not detach the tables. A table added above still belongs to
        ' that DataSet, so passing the same DataTable in again makes Tables.Add throw.
        LDS_Initiate = Nothing
        LDT_Temp = Nothing
        ' LDT_Table is passed ByVal, so this clears only the local reference; the caller's table
        ' is untouched.
        LDT_Table = Nothing

    End Function

    ''' <summary>
    ''' Applies each row by its OperationCode: ADD, UPD or DEL. Rows with a blank Inhouse_Short_Code
    ''' or CASC_Product_Code are skipped, and other operation codes are ignored. An exception on any
    ''' row stops all remaining rows, because the Try wraps the whole loop.
    ''' </summary>
    Private Function PerformUpdateCASCCode(ByVal ds As DataSet) As Boolean
        Try

            ' An empty DataSet or an empty first table leaves the stored records unchanged.
            If ds.Tables.Count > 0 Then
                If ds.Tables(0).Rows.Count > 0 Then
                    Dim intCounter As Integer
                    Dim objCASCProductLinkHS As TradEConnectUC.CASCProductLinkHS
                    Dim objCASCProductLinkHSMgr As TradEConnectUC.CASCProductLinkHSMgr
                    intCounter = 0

                    ' Rows are applied by index in the table's own row order. A DefaultView sort
                    ' orders only views of the table, not Rows.
                    For intCounter = 0 To ds.Tables(0).Rows.Count - 1
                        objCASCProductLinkHS = New TradEConnectUC.CASCProductLinkHS
                        ' The manager is fetched through GetInstance for every row.
                        objCASCProductLinkHSMgr = TradEConnectUC.CASCProductLinkHSMgr.GetInstance
                        ' Convert.ToString turns DBNull into "", so a null code counts as blank
                        ' and the row is skipped.
                        If Len(Convert.ToString(ds.Tables(0).Rows(intCounter).Item("Inhouse_Short_Code")).Trim) <> 0 Then
                            If Len(Convert.ToString(ds.Tables(0).Rows(intCounter).Item("CASC_Product_Code")).Trim) <> 0 Then
                                ' The stored record is looked up by Inhouse_Short_Code and
                                ' CASC_Product_Code, the manager's key. Nothing means no stored
                                ' record was found.
                                objCASCProductLinkHS = objCASCProductLinkHSMgr.Item(Convert.ToString(ds.Tables(0).Rows(intCounter).Item("Inhouse_Short_Code")).Trim & Convert.ToString(ds.Tables(0).Rows(intCounter).Item("CASC_Product_Code")).Trim)
                                ' The key is the two trimmed codes joined with nothing between
                                ' them. For example, AB and 123 give AB123. A found record is
                                ' reloaded so the checks below see its stored values.
                                If Not objCASCProductLinkHS Is Nothing Then
                                    objCASCProductLinkHS.LoadRecord()
                                End If
                                ' The code is trimmed first, so " UPD " counts as UPD.
                                Select Case Trim(ds.Tables(0).Rows(intCounter).Item("OperationCode").ToString)
                                    Case "ADD"
                                        Dim objOldCASCProductLinkHS As TradEConnectUC.CASCProductLinkHS = Nothing
                                        ' If a record is found but its reloaded codes differ from
                                        ' the row's, it is kept, filled from the row below and
                                        ' saved in place, and nothing is deleted.
                                        If Not objCASCProductLinkHS Is Nothing Then
                                            ' When both codes match, ADD deletes the stored record
                                            ' and saves a fresh one, so a repeated ADD replaces
                                            ' the record instead of duplicating it.
                                            If objCASCProductLinkHS.InhouseShortCode = Convert.ToString(ds.Tables(0).Rows(intCounter).Item("Inhouse_Short_Code")).Trim And objCASCProductLinkHS.CASCProductCode = Convert.ToString(ds.Tables(0).Rows(intCounter).Item("CASC_Product_Code")).Trim Then
                                                objOldCASCProductLinkHS = objCASCProductLinkHS
                                                objCASCProductLinkHS = New TradEConnectUC.CASCProductLinkHS()
                                            End If
                                        Else
                                            ' With no stored record, a new one is filled and
                                            ' saved.
                                            objCASCProductLinkHS = New TradEConnectUC.CASCProductLinkHS
                                        End If
                                        With ds.Tables(0).Rows(intCounter)
                                            objCASCProductLinkHS.InhouseShortCode = Convert.ToString(.Item("Inhouse_Short_Code")).Trim
                                            objCASCProductLinkHS.CASCProductCode = Convert.ToString(.Item("CASC_Product_Code")).Trim
                                            objCASCProductLinkHS.CASCProductQuantity = Convert.ToDouble(.Item("CASC_Product_Quantity"))
                                            objCASCProductLinkHS.CASCProductUOM = Convert.ToString(.Item("CASC_Product_UOM")).Trim
                                            objCASCProductLinkHS.Description1 = Convert.ToString(.Item("Description_1")).Trim
                                            ' Only the exact text "0" gives False. Anything else,
                                            ' including an empty or DBNull value (which
                                            ' Convert.ToString makes ""), gives True. For example,
                                            ' "" becomes True and "N" becomes True.
                                            If Convert.ToString(.Item("Import_Indicator")) = "0" Then
                                                objCASCProductLinkHS.ImportIndicator = False
                                            Else
                                                objCASCProductLinkHS.ImportIndicator = True
                                            End If
                                            If Convert.ToString(.Item("Export_Indicator")) = "0" Then
                                                objCASCProductLinkHS.ExportIndicator = False
                                            Else
                                                objCASCProductLinkHS.ExportIndicator = True
                                            End If
                                            If Convert.ToString(.Item("Transhipment_Indicator")) = "0" Then
                                                objCASCProductLinkHS.TranshipmentIndicator = False
                                            Else
                                                objCASCProductLinkHS.TranshipmentIndicator = True
                                            End If
                                            objCASCProductLinkHS.IMControlDepartement = Convert.ToString(.Item("IM_Control_Departement")).Trim
                                            objCASCProductLinkHS.EXControlDepartement = Convert.ToString(.Item("EX_Control_Departement")).Trim
                                            objCASCProductLinkHS.TPControlDepartement = Convert.ToString(.Item("TP_Control_Departement")).Trim
                                            objCASCProductLinkHS.IMCDDescription = Convert.ToString(.Item("IM_CD_Description")).Trim
                                            objCASCProductLinkHS.EXCDDescription = Convert.ToString(.Item("EX_CD_Description")).Trim
                                            objCASCProductLinkHS.TPCDDescription = Convert.ToString(.Item("TP_CD_Description")).Trim
                                            objCASCProductLinkHS.ReleaseNumber = Convert.ToString(.Item("ReleaseNumber")).Trim
                                            ' Both DateTime.MinValue and MinDate are stored as
                                            ' MinDate, so "no date" has a single stored form. The
                                            ' same rule applies to every date field below.
                                            If IsDBNull(.Item("ReleaseDate")) OrElse .Item("ReleaseDate") = CDate(System.DateTime.MinValue) OrElse .Item("ReleaseDate") = CDate(MinDate) Then
                                                objCASCProductLinkHS.ReleaseDate = CDate(MinDate)
                                            Else
                                                objCASCProductLinkHS.ReleaseDate = Convert.ToDateTime(.Item("ReleaseDate"))
                                            End If
                                            objCASCProductLinkHS.PreviousReleaseNumber = Convert.ToString(.Item("PreviousReleaseNumber")).Trim
                                            If IsDBNull(.Item("PreviousReleaseDate")) OrElse .Item("PreviousReleaseDate") = CDate(System.DateTime.MinValue) OrElse .Item("PreviousReleaseDate") = CDate(MinDate) Then
                                                objCASCProductLinkHS.PreviousReleaseDate = CDate(MinDate)
                                            Else
                                                objCASCProductLinkHS.PreviousReleaseDate = Convert.ToDateTime(.Item("PreviousReleaseDate"))
                                            End If
                                            objCASCProductLinkHS.ReferenceID = Convert.ToString(.Item("ReferenceID")).Trim
                                            If IsDBNull(.Item("EffectiveDate")) OrElse .Item("EffectiveDate") = CDate(System.DateTime.MinValue) OrElse .Item("EffectiveDate") = CDate(MinDate) Then
                                                objCASCProductLinkHS.EffectiveDate = CDate(MinDate)
                                            Else
                                                objCASCProductLinkHS.EffectiveDate = Convert.ToDateTime(.Item("EffectiveDate"))
                                            End If
                                            If IsDBNull(.Item("ExpiryDate")) OrElse .Item("ExpiryDate") = CDate(System.DateTime.MinValue) OrElse .Item("ExpiryDate") = CDate(MinDate) Then
                                                objCASCProductLinkHS.ExpiryDate = CDate(MinDate)
                                            Else
                                                objCASCProductLinkHS.ExpiryDate = Convert.ToDateTime(.Item("ExpiryDate"))
                                            End If
                                        End With
                                        ' The old record is deleted only after the replacement is
                                        ' fully filled and before it is saved, so the two are
                                        ' never stored together. If Delete throws, Save is not
                                        ' reached.
                                        If Not objOldCASCProductLinkHS Is Nothing Then
                                            objOldCASCProductLinkHS.Delete()
                                        End If
                                        objCASCProductLinkHS.Save()

                                    ' UPD changes only a record that was found by both codes.
                                    ' Product code and quantity are never changed by an update.
                                    Case "UPD"
                                        If Not objCASCProductLinkHS Is Nothing Then
                                            ' A found record whose InhouseShortCode is Nothing is
                                            ' treated as absent and left as is. The same check
                                            ' guards DEL.
                                            If objCASCProductLinkHS.InhouseShortCode Is Nothing Then
                                            Else
                                                With ds.Tables(0).Rows(intCounter)
                                                    ' A blank text field keeps the stored value. The
                                                    ' indicators, release numbers, reference ID and
                                                    ' dates have no such check and are always
                                                    ' overwritten. For example, a blank ReleaseNumber
                                                    ' clears the stored one.
                                                    If Len(Convert.ToString(.Item("CASC_Product_UOM")).Trim) <> 0 Then
                                                        objCASCProductLinkHS.CASCProductUOM = Convert.ToString(.Item("CASC_Product_UOM")).Trim
                                                    End If
                                                    If Len(Convert.ToString(.Item("Description_1")).Trim) <> 0 Then
                                                        objCASCProductLinkHS.Description1 = Convert.ToString(.Item("Description_1")).Trim
                                                    End If
                                                    ' The indicators follow the same "0" rule as in ADD.
                                                    If Convert.ToString(.Item("Import_Indicator")) = "0" Then
                                                        objCASCProductLinkHS.ImportIndicator = False
                                                    Else
                                                        objCASCProductLinkHS.ImportIndicator = True
                                                    End If
                                                    If Convert.ToString(.Item("Export_Indicator")) = "0" Then
                                                        objCASCProductLinkHS.ExportIndicator = False
                                                    Else
                                                        objCASCProductLinkHS.ExportIndicator = True
                                                    End If
                                                    If Convert.ToString(.Item("Transhipment_Indicator")) = "0" Then
                                                        objCASCProductLinkHS.TranshipmentIndicator = False
                                                    Else
                                                        objCASCProductLinkHS.TranshipmentIndicator = True
                                                    End If
                                                    If Len(Convert.ToString(.Item("IM_Control_Departement")).Trim) <> 0 Then
                                                        objCASCProductLinkHS.IMControlDepartement = Convert.ToString(.Item("IM_Control_Departement")).Trim
                                                    End If
                                                    If Len(Convert.ToString(.Item("EX_Control_Departement")).Trim) <> 0 Then
                                                        objCASCProductLinkHS.EXControlDepartement = Convert.ToString(.Item("EX_Control_Departement")).Trim
                                                    End If
                                                    If Len(Convert.ToString(.Item("TP_Control_Departement")).Trim) <> 0 Then
                                                        objCASCProductLinkHS.TPControlDepartement = Convert.ToString(.Item("TP_Control_Departement")).Trim
                                                    End If
                                                    If Len(Convert.ToString(.Item("IM_CD_Description")).Trim) <> 0 Then
                                                        objCASCProductLinkHS.IMCDDescription = Convert.ToString(.Item("IM_CD_Description")).Trim
                                                    End If
                                                    If Len(Convert.ToString(.Item("EX_CD_Description")).Trim) <> 0 Then
                                                        objCASCProductLinkHS.EXCDDescription = Convert.ToString(.Item("EX_CD_Description")).Trim
                                                    End If
                                                    If Len(Convert.ToString(.Item("TP_CD_Description")).Trim) <> 0 Then
                                                        objCASCProductLinkHS.TPCDDescription = Convert.ToString(.Item("TP_CD_Description")).Trim
                                                    End If
                                                    objCASCProductLinkHS.ReleaseNumber = Convert.ToString(.Item("ReleaseNumber")).Trim
                                                    If IsDBNull(.Item("ReleaseDate")) OrElse .Item("ReleaseDate") = CDate(System.DateTime.MinValue) OrElse .Item("ReleaseDate") = CDate(MinDate) Then
                                                        objCASCProductLinkHS.ReleaseDate = CDate(MinDate)
                                                    Else
                                                        objCASCProductLinkHS.ReleaseDate = Convert.ToDateTime(.Item("ReleaseDate"))
                                                    End If
                                                    objCASCProductLinkHS.PreviousReleaseNumber = Convert.ToString(.Item("PreviousReleaseNumber")).Trim
                                                    If IsDBNull(.Item("PreviousReleaseDate")) OrElse .Item("PreviousReleaseDate") = CDate(System.DateTime.MinValue) OrElse .Item("PreviousReleaseDate") = CDate(MinDate) Then
                                                        objCASCProductLinkHS.PreviousReleaseDate = CDate(MinDate)
                                                    Else
                                                        objCASCProductLinkHS.PreviousReleaseDate = Convert.ToDateTime(.Item("PreviousReleaseDate"))
                                                    End If
                                                    objCASCProductLinkHS.ReferenceID = Convert.ToString(.Item("ReferenceID")).Trim
                                                    If IsDBNull(.Item("EffectiveDate")) OrElse .Item("EffectiveDate") = CDate(System.DateTime.MinValue) OrElse .Item("EffectiveDate") = CDate(MinDate) Then
                                                        objCASCProductLinkHS.EffectiveDate = CDate(MinDate)
                                                    Else
                                                        objCASCProductLinkHS.EffectiveDate = Convert.ToDateTime(.Item("EffectiveDate"))
                                                    End If
                                                    If IsDBNull(.Item("ExpiryDate")) OrElse .Item("ExpiryDate") = CDate(System.DateTime.MinValue) OrElse .Item("ExpiryDate") = CDate(MinDate) Then
                                                        objCASCProductLinkHS.ExpiryDate = CDate(MinDate)
                                                    Else
                                                        objCASCProductLinkHS.ExpiryDate = Convert.ToDateTime(.Item("ExpiryDate"))
                                                    End If
                                                End With
                                                ' UPD ends with the record's Update, while ADD ends
                                                ' with Save.
                                                objCASCProductLinkHS.Update()
                                            End If
                                        End If
                                    ' DEL removes the record matched by both codes.
                                    Case "DEL"
                                        If Not objCASCProductLinkHS Is Nothing Then
                                            If objCASCProductLinkHS.InhouseShortCode Is Nothing Then
                                            Else
                                                objCASCProductLinkHS.Delete()
                                            End If
                                        End If
                                    Case Else
                                End Select
                            End If
                        End If
                    Next
                End If
            End If
            ' This is reached only when no row threw, which includes an empty DataSet or an empty
            ' table.
            PerformUpdateCASCCode = True

        Catch ex As Exception
            ' Only users in the Administrator role get the exception logged; every failure goes to
            ' the error database and False is returned. The rows already applied stay applied.
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRix.Utilities.CalnoRixExceptionEvent.LogNoPrompt(ex)
            End If
            TradEConnectDC.ErrorDatabase.LogException(ex)
            PerformUpdateCASCCode = False
        End Try

    End Function
#End Region
End Class
