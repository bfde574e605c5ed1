Imports System.Reflection
Imports CalnoRix.Utilities
Imports TradEConnectDC

Namespace Global.TradEConnectUC

    ''' <summary>
    ''' The common base of the code-table records: one row of TableName, its key in KeyColumns. A column maps to the
    ''' property of the same name without underscores (any case), or to the one Renames gives. Strings start as "",
    ''' dates as CalnoRixConstant.MinDate (the "no date" value).
    ''' </summary>
    Public MustInherit Class BusinessBase

        Public Event ObjectChanged(ByVal sender As Object, ByVal e As ChangedEventArgs)

        ''' <summary>A record was inserted or deleted: the managers that cache its table follow (BusinessMgr).</summary>
        Friend Shared Event Written(ByVal objRecord As BusinessBase, ByVal bolDeleted As Boolean)

        Private Shared mobjColumns As New Dictionary(Of String, String())(StringComparer.OrdinalIgnoreCase)
        Private mstrTable As String
        Private mstrKeyColumns() As String
        Private mobjRenames As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        Protected Sub New(ByVal strTable As String, ByVal ParamArray strKeyColumns() As String)
            mstrTable = strTable
            mstrKeyColumns = strKeyColumns
            For Each objProperty As PropertyInfo In Me.GetType().GetProperties()
                If objProperty.CanWrite AndAlso objProperty.GetIndexParameters().Length = 0 AndAlso objProperty.DeclaringType IsNot GetType(BusinessBase) Then
                    If objProperty.PropertyType Is GetType(String) Then objProperty.SetValue(Me, "", Nothing)
                    If objProperty.PropertyType Is GetType(Date) Then objProperty.SetValue(Me, CalnoRixConstant.MinDate, Nothing)
                End If
            Next
        End Sub

        ''' <summary>The table this record is read from and written to (a manager of a twin table sets its own).</summary>
        Public Property TableName() As String
            Get
                Return mstrTable
            End Get
            Set(ByVal value As String)
                mstrTable = value
            End Set
        End Property

        ''' <summary>The manager key: the key columns' values joined.</summary>
        Public ReadOnly Property Key() As String
            Get
                Dim strKey As String = ""
                For Each strColumn As String In mstrKeyColumns
                    strKey &= Convert.ToString(ColumnProperty(strColumn).GetValue(Me, Nothing))
                Next
                Return strKey
            End Get
        End Property

        ''' <summary>Maps a column to a property whose name is not the column's without underscores.</summary>
        Protected Sub Rename(ByVal strColumn As String, ByVal strProperty As String)
            mobjRenames(strColumn) = strProperty
        End Sub

        Private Function ColumnProperty(ByVal strColumn As String) As PropertyInfo
            Dim strProperty As String = Nothing
            If Not mobjRenames.TryGetValue(strColumn, strProperty) Then strProperty = strColumn.Replace("_", "")
            Return Me.GetType().GetProperty(strProperty, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
        End Function

        Private Function Columns() As String()
            SyncLock mobjColumns
                If Not mobjColumns.ContainsKey(mstrTable) Then
                    Dim dtSchema As DataTable = DBHelper.GetDataTable("SELECT * FROM " & mstrTable & " WHERE 1 = 0")
                    Dim strColumns As New List(Of String)
                    For Each dcColumn As DataColumn In dtSchema.Columns
                        strColumns.Add(dcColumn.ColumnName)
                    Next
                    mobjColumns(mstrTable) = strColumns.ToArray()
                End If
                Return mobjColumns(mstrTable)
            End SyncLock
        End Function

        ''' <summary>Sets the properties from a row of the table.</summary>
        Public Overridable Sub Fill(ByVal drRow As DataRow)
            For Each dcColumn As DataColumn In drRow.Table.Columns
                Dim objProperty As PropertyInfo = ColumnProperty(dcColumn.ColumnName)
                If objProperty Is Nothing OrElse Not objProperty.CanWrite Then Continue For
                Dim objValue As Object = drRow(dcColumn)
                If IsDBNull(objValue) Then
                    If objProperty.PropertyType Is GetType(String) Then objValue = ""
                    If objProperty.PropertyType Is GetType(Date) Then objValue = CalnoRixConstant.MinDate
                    If IsDBNull(objValue) Then Continue For
                End If
                If objProperty.PropertyType Is GetType(String) Then objValue = Convert.ToString(objValue).TrimEnd()
                objProperty.SetValue(Me, CTypeDynamic(objValue, objProperty.PropertyType), Nothing)
            Next
        End Sub

        Private Function ColumnValue(ByVal strColumn As String) As Object
            If strColumn.Equals("Time_Stamp", StringComparison.OrdinalIgnoreCase) Then Return Now
            Dim objValue As Object = ColumnProperty(strColumn).GetValue(Me, Nothing)
            If TypeOf objValue Is Boolean Then
                If CBool(objValue) Then
                    Return 1
                Else
                    Return 0
                End If
            End If
            Return objValue
        End Function

        ''' <summary>The columns this record writes: those with a property, and Time_Stamp.</summary>
        Private Function WrittenColumns() As List(Of String)
            Dim strColumns As New List(Of String)
            For Each strColumn As String In Columns()
                If strColumn.Equals("Time_Stamp", StringComparison.OrdinalIgnoreCase) OrElse ColumnProperty(strColumn) IsNot Nothing Then strColumns.Add(strColumn)
            Next
            Return strColumns
        End Function

        Private Function KeyWhere(ByVal objValues As List(Of Object)) As String
            Dim strWhere As New List(Of String)
            For Each strColumn As String In mstrKeyColumns
                strWhere.Add("[" & strColumn & "] = @p" & objValues.Count)
                objValues.Add(ColumnValue(strColumn))
            Next
            Return " WHERE " & String.Join(" AND ", strWhere.ToArray())
        End Function

        ''' <summary>Reads this record's row again by its key; False when there is none.</summary>
        Public Overridable Function LoadRecord() As Boolean
            Dim objValues As New List(Of Object)
            Dim dtRecord As DataTable = DBHelper.GetDataTable("SELECT * FROM " & mstrTable & KeyWhere(objValues), objValues.ToArray())
            If dtRecord.Rows.Count = 0 Then Return False
            Fill(dtRecord.Rows(0))
            Return True
        End Function

        ''' <summary>A new record filled from this one's row, its key fields blank (the record Duplicate opens).</summary>
        Public Function Duplicate() As BusinessBase
            Dim objRecord As BusinessBase = CType(Activator.CreateInstance(Me.GetType()), BusinessBase)
            Dim objValues As New List(Of Object)
            objRecord.TableName = mstrTable
            objRecord.Fill(DBHelper.GetDataTable("SELECT * FROM " & mstrTable & KeyWhere(objValues), objValues.ToArray()).Rows(0))
            For Each strColumn As String In mstrKeyColumns
                objRecord.ColumnProperty(strColumn).SetValue(objRecord, "", Nothing)
            Next
            Return objRecord
        End Function

        ''' <summary>Inserts this record (into the loaded managers of its table too) and reports it added.</summary>
        Public Overridable Sub Save()
            Dim strColumns As List(Of String) = WrittenColumns()
            Dim strParams As New List(Of String)
            Dim objValues As New List(Of Object)
            For Each strColumn As String In strColumns
                strParams.Add("@p" & objValues.Count)
                objValues.Add(ColumnValue(strColumn))
            Next
            DBHelper.ExecuteNonQuery("INSERT INTO " & mstrTable & " ([" & String.Join("], [", strColumns.ToArray()) & "]) VALUES (" & _
                String.Join(", ", strParams.ToArray()) & ")", objValues.ToArray())
            RaiseEvent Written(Me, False)
            RaiseEvent ObjectChanged(Me, New ChangedEventArgs(ChangedEventArgs.eChange.Add))
        End Sub

        ''' <summary>Writes this record's fields to its row (found by its key) and reports it updated.</summary>
        Public Overridable Sub Update()
            Dim strSets As New List(Of String)
            Dim objValues As New List(Of Object)
            For Each strColumn As String In WrittenColumns()
                If Array.IndexOf(mstrKeyColumns, strColumn) >= 0 Then Continue For
                strSets.Add("[" & strColumn & "] = @p" & objValues.Count)
                objValues.Add(ColumnValue(strColumn))
            Next
            DBHelper.ExecuteNonQuery("UPDATE " & mstrTable & " SET " & String.Join(", ", strSets.ToArray()) & KeyWhere(objValues), objValues.ToArray())
            RaiseEvent ObjectChanged(Me, New ChangedEventArgs(ChangedEventArgs.eChange.Update))
        End Sub

        ''' <summary>Deletes this record's row (and takes it out of the loaded managers of its table).</summary>
        Public Overridable Sub Delete()
            Dim objValues As New List(Of Object)
            DBHelper.ExecuteNonQuery("DELETE FROM " & mstrTable & KeyWhere(objValues), objValues.ToArray())
            RaiseEvent Written(Me, True)
        End Sub

        ''' <summary>The text of the record's first list column: its key.</summary>
        Public Overrides Function ToString() As String
            Return Key
        End Function
    End Class
End Namespace
