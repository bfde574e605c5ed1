Imports System.Reflection
Imports System.Text.RegularExpressions
Imports TradEConnectDC

Namespace Global.TradEPermit.UC

    ''' <summary>
    ''' Base of every permit part. Its String properties start as "". Its simple properties are the columns of
    ''' the table ttec_ted_&lt;type name&gt; (JobNumber -> Job_Number, ItemCASCProduct -> ttec_ted_item_casc_product);
    ''' its object properties and List(Of part) properties are saved and loaded with it under the same keys.
    ''' </summary>
    Public MustInherit Class PermitRecord
        ''' <summary>
        ''' Keys of the declaration, set by the keyed constructor or by LoadGraph. SaveRecord
        ''' deletes and inserts under them, and LoadGraph selects by them. They stay "" when the
        ''' parameterless constructor is used.
        ''' </summary>
        Private mstrKeyJobNumber As String = ""
        Private mstrKeyCRNumber As String = ""
        Private mstrKeyUserID As String = ""

        ''' <summary>
        ''' Walks the runtime type's public properties, so String properties declared in derived
        ''' classes, such as Transport.VesselName, start as "" instead of Nothing. Integer, Double,
        ''' Boolean and Date properties keep their type defaults.
        ''' </summary>
        Protected Sub New()
            For Each objProp As PropertyInfo In Me.GetType().GetProperties()
                If objProp.PropertyType Is GetType(String) AndAlso objProp.CanWrite Then objProp.SetValue(Me, "", Nothing)
            Next
        End Sub

        ''' <summary>Keeps the keys (job number, CR number, user ID) under which Save writes the graph.</summary>
        Protected Sub New(ByVal strJobNumber As String, ByVal strCRNumber As String, ByVal strUserID As String)
            ' Me.New() runs first so the String defaults are in place before the keys are stored.
            Me.New()
            mstrKeyJobNumber = strJobNumber
            mstrKeyCRNumber = strCRNumber
            mstrKeyUserID = strUserID
        End Sub

        ''' <summary>The column that carries the position (1-based) of a list element to the rows of its own parts.</summary>
        Protected Friend Overridable Function ChildKeyColumn() As String
            ' InsertGraph and LoadParts add this column to the keys of a list element's own parts,
            ' holding the element's list position. An override renames that column for one element
            ' type.
            Return "Sequence_Number"
        End Function

        ''' <summary>
        ''' Puts "_" between a lower-case letter or digit and a capital, and before the last capital
        ''' of a run that is followed by a lower-case letter. For example, "JobNumber" gives
        ''' "Job_Number", "UserID" gives "User_ID", "CRNumber" gives "CR_Number" and
        ''' "TotalCIFFOBAmount" gives "Total_CIFFOB_Amount".
        ''' </summary>
        Public Shared Function ColumnName(ByVal strProperty As String) As String
            Return Regex.Replace(strProperty, "(?<=[a-z0-9])(?=[A-Z])|(?<=[A-Z])(?=[A-Z][a-z])", "_")
        End Function

        ''' <summary>
        ''' Uses only the type's short name, lower-cased after ColumnName, so TradeNetMessage maps
        ''' to ttec_ted_trade_net_message and SupportingDocRef to ttec_ted_supporting_doc_ref.
        ''' </summary>
        Public Shared Function TableName(ByVal objType As Type) As String
            Return "ttec_ted_" & ColumnName(objType.Name).ToLower()
        End Function

        ''' <summary>
        ''' Only these five types are columns, so a property of any other non-part type, such as
        ''' Long or Decimal, is neither saved nor loaded.
        ''' </summary>
        Public Shared Function IsSimple(ByVal objType As Type) As Boolean
            Return objType Is GetType(String) OrElse objType Is GetType(Integer) OrElse objType Is GetType(Double) _
                OrElse objType Is GetType(Boolean) OrElse objType Is GetType(Date)
        End Function

        ''' <summary>
        ''' Gives the element type only for List(Of T) itself. Arrays, other collections and
        ''' non-generic types give Nothing, so they are not treated as part lists.
        ''' </summary>
        Public Shared Function ListType(ByVal objType As Type) As Type
            If objType.IsGenericType AndAlso objType.GetGenericTypeDefinition() Is GetType(List(Of )) Then Return objType.GetGenericArguments()(0)
            Return Nothing
        End Function

        ''' <summary>
        ''' A column is a public, simple-typed property that has a setter. InsertGraph, ReadRow and
        ''' LoadParts all use this filter, and a type with no columns has no row of its own to write
        ''' or read.
        ''' </summary>
        Public Shared Function Columns(ByVal objType As Type) As List(Of PropertyInfo)
            Dim lstColumns As New List(Of PropertyInfo)
            For Each objProp As PropertyInfo In objType.GetProperties()
                If IsSimple(objProp.PropertyType) AndAlso objProp.CanWrite Then lstColumns.Add(objProp)
            Next
            Return lstColumns
        End Function

        ''' <summary>Every part type under this one (object and list properties), this one first.</summary>
        Public Shared Sub PartTypes(ByVal objType As Type, ByVal lstTypes As List(Of Type))
            ' Works depth first: the type is added if absent, then every property whose type or
            ' List element type derives from PermitRecord is followed. A part type reached by
            ' several paths is therefore listed once, at its first place.
            If Not lstTypes.Contains(objType) Then lstTypes.Add(objType)
            For Each objProp As PropertyInfo In objType.GetProperties()
                Dim objPart As Type = ListType(objProp.PropertyType)
                If objPart Is Nothing Then
                    objPart = objProp.PropertyType
                End If
                ' One test covers both cases, because objPart is already the element type for a
                ' list property and the property type otherwise.
                If GetType(PermitRecord).IsAssignableFrom(objPart) Then PartTypes(objPart, lstTypes)
            Next
        End Sub

        ''' <summary>
        ''' Builds a new dictionary on each call, because callers copy and extend it per list
        ''' element. The names equal ColumnName of JobNumber, CRNumber and UserID, so these keys
        ''' take the place of such properties in inserted rows.
        ''' </summary>
        Private Function Keys() As Dictionary(Of String, Object)
            Dim dicKeys As New Dictionary(Of String, Object)
            dicKeys("Job_Number") = mstrKeyJobNumber
            dicKeys("CR_Number") = mstrKeyCRNumber
            dicKeys("User_ID") = mstrKeyUserID
            Return dicKeys
        End Function

        ''' <summary>Replaces the stored rows of this declaration (keys of the constructor) with the object graph.</summary>
        Protected Sub SaveRecord()
            ' All part types are deleted before anything is inserted, inside one transaction.
            ' Commit is the last step, so an exception in any delete or insert leaves the
            ' transaction uncommitted.
            Dim lstTypes As New List(Of Type)
            PartTypes(Me.GetType(), lstTypes)
            Using objConn As IDbConnection = DBHelper.OpenConnection(), objTrans As IDbTransaction = objConn.BeginTransaction()
                For Each objType As Type In lstTypes
                    If Columns(objType).Count > 0 Then
                        ' The delete matches only the three keys, so one statement per table
                        ' removes the rows of every list element at every depth. Types without
                        ' columns are skipped.
                        Execute(objConn, objTrans, "DELETE FROM " & TableName(objType) & " WHERE Job_Number = @p0 AND CR_Number = @p1 AND User_ID = @p2", _
                                New Object() {mstrKeyJobNumber, mstrKeyCRNumber, mstrKeyUserID})
                    End If
                Next
                ' Passes two separate Keys() dictionaries, because the root row and its direct
                ' parts are both written under the plain keys.
                InsertGraph(objConn, objTrans, Me, Keys(), Keys())
                objTrans.Commit()
            End Using
        End Sub

        ''' <summary>Inserts the row of a part under dicKeys, and its own parts under dicPartKeys.</summary>
        Private Shared Sub InsertGraph(ByVal objConn As IDbConnection, ByVal objTrans As IDbTransaction, ByVal objRecord As PermitRecord, _
                                       ByVal dicKeys As Dictionary(Of String, Object), ByVal dicPartKeys As Dictionary(Of String, Object))
            ' A part type with no columns writes no row, but its parts below are still walked.
            Dim lstColumns As List(Of PropertyInfo) = Columns(objRecord.GetType())
            If lstColumns.Count > 0 Then
                Dim dicValues As New Dictionary(Of String, Object)
                For Each objProp As PropertyInfo In lstColumns
                    dicValues(ColumnName(objProp.Name)) = objProp.GetValue(objRecord, Nothing)
                Next
                ' Keys are applied after the property values. A part's own Job_Number, CR_Number
                ' or User_ID column, and Sequence_Number when that is a key, therefore holds the
                ' key value rather than the property's.
                For Each objKey As KeyValuePair(Of String, Object) In dicKeys
                    dicValues(objKey.Key) = objKey.Value
                Next
                Dim lstParams As New List(Of String)
                ' Placeholders are numbered in dictionary order. Keys and Values enumerate in that
                ' same order, so column names, @pN names and values line up in the statement
                ' below.
                For intIndex As Integer = 0 To dicValues.Count - 1
                    lstParams.Add("@p" & intIndex)
                Next
                Execute(objConn, objTrans, "INSERT INTO " & TableName(objRecord.GetType()) & " (" & String.Join(", ", dicValues.Keys) & ") VALUES (" & _
                        String.Join(", ", lstParams) & ")", New List(Of Object)(dicValues.Values).ToArray())
            End If
            ' Every public property is checked, not just columns, so read-only part properties are
            ' saved too, and Nothing values match neither branch. An object part uses dicPartKeys
            ' for both its row and its parts, and a list element's row also takes dicPartKeys;
            ' only the element's own parts get its position.
            For Each objProp As PropertyInfo In objRecord.GetType().GetProperties()
                Dim objValue As Object = objProp.GetValue(objRecord, Nothing)
                If TypeOf objValue Is PermitRecord Then
                    InsertGraph(objConn, objTrans, objValue, dicPartKeys, dicPartKeys)
                ElseIf ListType(objProp.PropertyType) IsNot Nothing AndAlso objValue IsNot Nothing Then
                    Dim intPosition As Integer = 0
                    ' Positions count from 1 in list order. LoadParts numbers the rows again in
                    ' rowid order to find each element's parts.
                    For Each objChild As PermitRecord In objValue
                        intPosition += 1
                        ' Makes one copy per element, so each element's parts get only its own
                        ' position.
                        Dim dicChildKeys As New Dictionary(Of String, Object)(dicPartKeys)
                        dicChildKeys(objChild.ChildKeyColumn()) = intPosition
                        ' For example, a root holding a List(Of Transport) of two writes both
                        ' Transport rows under the three keys, keeping each one's SequenceNumber.
                        ' The parts of the second Transport are written with Sequence_Number = 2
                        ' added.
                        InsertGraph(objConn, objTrans, objChild, dicPartKeys, dicChildKeys)
                    Next
                End If
            Next
        End Sub

        Private Shared Sub Execute(ByVal objConn As IDbConnection, ByVal objTrans As IDbTransaction, ByVal strSQL As String, ByVal values() As Object)
            Using objCmd As IDbCommand = DBHelper.NewCommand(objConn, objTrans, strSQL, values)
                objCmd.ExecuteNonQuery()
            End Using
        End Sub

        ''' <summary>Loads the object graph stored under the given keys. Returns False when this part has no row.</summary>
        Protected Function LoadGraph(ByVal strJobNumber As String, ByVal strCRNumber As String, ByVal strUserID As String) As Boolean
            ' Stores the keys before loading, so a later SaveRecord writes back under the same
            ' keys. The result reflects only the root's own row: an object part without a row
            ' keeps its values, and a list without rows ends up empty.
            mstrKeyJobNumber = strJobNumber
            mstrKeyCRNumber = strCRNumber
            mstrKeyUserID = strUserID
            Return LoadParts(Me, Keys(), True)
        End Function

        Private Shared Function SelectRows(ByVal objType As Type, ByVal dicKeys As Dictionary(Of String, Object)) As DataTable
            Dim lstWhere As New List(Of String)
            For Each strKey As String In dicKeys.Keys
                lstWhere.Add(strKey & " = @p" & lstWhere.Count)
            Next
            Return DBHelper.GetDataTable("SELECT * FROM " & TableName(objType) & " WHERE " & String.Join(" AND ", lstWhere) & " ORDER BY rowid", _
                                         New List(Of Object)(dicKeys.Values).ToArray())
        End Function

        ''' <summary>
        ''' Only columns present in the result and not NULL are set, so other properties keep their
        ''' current values, such as "" from the constructor. Convert.ChangeType turns the stored
        ''' value into the property type, such as a 64-bit integer into Integer.
        ''' </summary>
        Protected Shared Sub ReadRow(ByVal objRecord As PermitRecord, ByVal drRow As DataRow)
            For Each objProp As PropertyInfo In Columns(objRecord.GetType())
                Dim strColumn As String = ColumnName(objProp.Name)
                If drRow.Table.Columns.Contains(strColumn) AndAlso Not IsDBNull(drRow(strColumn)) Then
                    objProp.SetValue(objRecord, Convert.ChangeType(drRow(strColumn), objProp.PropertyType), Nothing)
                End If
            Next
        End Sub

        ''' <summary>
        ''' bolOwnRow is False for list elements, whose row the caller already read; otherwise only
        ''' the first matching row is used. bolFound stays True when the type has no columns or
        ''' bolOwnRow is False.
        ''' </summary>
        Private Shared Function LoadParts(ByVal objRecord As PermitRecord, ByVal dicKeys As Dictionary(Of String, Object), ByVal bolOwnRow As Boolean) As Boolean
            Dim bolFound As Boolean = True
            If bolOwnRow AndAlso Columns(objRecord.GetType()).Count > 0 Then
                Dim dtRows As DataTable = SelectRows(objRecord.GetType(), dicKeys)
                bolFound = dtRows.Rows.Count > 0
                If bolFound Then ReadRow(objRecord, dtRows.Rows(0))
            End If
            For Each objProp As PropertyInfo In objRecord.GetType().GetProperties()
                Dim objValue As Object = objProp.GetValue(objRecord, Nothing)
                Dim objElementType As Type = ListType(objProp.PropertyType)
                ' Object parts are loaded only if already created: a Nothing part stays Nothing,
                ' and its result is ignored. The same keys are used, as in InsertGraph.
                If TypeOf objValue Is PermitRecord Then
                    LoadParts(objValue, dicKeys, True)
                ElseIf objElementType IsNot Nothing AndAlso GetType(PermitRecord).IsAssignableFrom(objElementType) Then
                    ' The list property must already hold a list. It is emptied so a reload does
                    ' not append to old elements.
                    objValue.Clear()
                    Dim intPosition As Integer = 0
                    ' Element rows are selected with the owner's keys, which are the keys
                    ' InsertGraph wrote them under, and are numbered 1, 2, … in rowid order.
                    For Each drRow As DataRow In SelectRows(objElementType, dicKeys).Rows
                        intPosition += 1
                        ' The element type needs a public parameterless constructor, which sets
                        ' its Strings to "" before ReadRow fills it.
                        Dim objChild As PermitRecord = Activator.CreateInstance(objElementType)
                        ReadRow(objChild, drRow)
                        Dim dicChildKeys As New Dictionary(Of String, Object)(dicKeys)
                        dicChildKeys(objChild.ChildKeyColumn()) = intPosition
                        ' Passes False since this row was just read. Its parts are looked up with
                        ' its position added under ChildKeyColumn.
                        LoadParts(objChild, dicChildKeys, False)
                        objValue.Add(objChild)
                    Next
                End If
            Next
            Return bolFound
        End Function
    End Class
End Namespace
