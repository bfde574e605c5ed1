' Copies a DataTable, drops every row whose value in a named column repeats an earlier row's
' value, and hands the result back through a ByRef table, returning True on success.
Imports System.util
Imports System.data
Imports System.text
Imports TradEConnect.Ultility
Imports MySql.Data.MySqlClient
Imports CCN.MasterCode
Imports TradEConnect.DataLayer
Imports CalnoRixCommunication.Proxy
Imports CCN.CodeUpdate
Imports TradEConnect.Communication
Imports System.Linq
Imports TradEConnect.DataLayer.Update


Partial Public Class frmCodeUpdates
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns False if any step throws, such as for an unknown colName; LDT_Table itself is only
    ''' read.
    ''' </summary>
    Private Function fn_RemoveDuplicateDataTable(ByVal LDT_Table As DataTable, _
                                        ByVal colName As String, _
                                        Optional ByRef ADT_Table As DataTable = Nothing _
                                        ) As Boolean

        Dim _ReturnValue As Boolean
        Dim _DataTable As New DataTable
        Dim _HashTable As New Hashtable
        Dim _CollatedEntries As New ArrayList
        Try

            _DataTable.Merge(LDT_Table)

            ' The first occurrence wins: for key values A, B, A, only the third row is collected
            ' for removal.
            For Each _DataRow As DataRow In _DataTable.Rows

                If _HashTable.Contains(_DataRow(colName)) Then

                    _CollatedEntries.Add(_DataRow)
                Else

                    _HashTable.Add(_DataRow(colName), String.Empty)
                End If
            Next

            ' Rows are removed only after the first loop ends, because deleting rows while
            ' enumerating them would break the For Each.
            For Each _RowItem As DataRow In _CollatedEntries

                _DataTable.Rows.Remove(_RowItem)
            Next

            _DataTable.AcceptChanges()

            ' Clear followed by Merge replaces the caller's rows rather than appending to them.
            If ADT_Table Is Nothing Then ADT_Table = New DataTable
            ADT_Table.Clear()
            ADT_Table.Merge(_DataTable)

            _ReturnValue = True
        Catch ex As Exception

        Finally
            _DataTable = Nothing
            _HashTable = Nothing
            _CollatedEntries = Nothing
        End Try

        Return _ReturnValue

    End Function
End Class
