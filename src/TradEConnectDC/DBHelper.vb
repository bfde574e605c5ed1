Imports System.Data.SqlClient
Imports System.Data.SQLite
Imports System.IO
Imports CalnoRix.Utilities

Namespace Global.TradEConnectDC

    ''' <summary>
    ''' The one place that opens the configured database: System.Data.SQLite for "SQLite", SqlClient for "SQLEXPRESS".
    ''' Values are bound in order to the parameters @p0, @p1, ... of the SQL text.
    ''' </summary>
    Public Class DBHelper
        Public Shared Function OpenConnection() As IDbConnection
            Dim strType As String = CalnoRixRegReader.getDatabaseType()
            Dim objConn As IDbConnection
            If strType = CalnoRixConstant.DatabaseType.SQLite Then
                objConn = New SQLiteConnection(CalnoRixRegReader.getConnString(strType, ""))
            Else
                objConn = New SqlConnection(CalnoRixRegReader.getConnString(strType, ""))
            End If
            objConn.Open()
            Return objConn
        End Function

        ''' <summary>A command on objConn (in objTrans when it is not Nothing), its values bound to @p0, @p1, ...</summary>
        Public Shared Function NewCommand(ByVal objConn As IDbConnection, ByVal objTrans As IDbTransaction, ByVal strSQL As String, ByVal ParamArray values() As Object) As IDbCommand
            Dim objCmd As IDbCommand = objConn.CreateCommand()
            objCmd.Transaction = objTrans
            objCmd.CommandText = strSQL
            For intIndex As Integer = 0 To values.Length - 1
                Dim objParam As IDbDataParameter = objCmd.CreateParameter()
                objParam.ParameterName = "@p" & intIndex
                If values(intIndex) Is Nothing Then
                    objParam.Value = DBNull.Value
                Else
                    objParam.Value = values(intIndex)
                End If
                objCmd.Parameters.Add(objParam)
            Next
            Return objCmd
        End Function

        Public Shared Function ExecuteNonQuery(ByVal strSQL As String, ByVal ParamArray values() As Object) As Integer
            Using objConn As IDbConnection = OpenConnection(), objCmd As IDbCommand = NewCommand(objConn, Nothing, strSQL, values)
                Return objCmd.ExecuteNonQuery()
            End Using
        End Function

        Public Shared Function ExecuteScalar(ByVal strSQL As String, ByVal ParamArray values() As Object) As Object
            Using objConn As IDbConnection = OpenConnection(), objCmd As IDbCommand = NewCommand(objConn, Nothing, strSQL, values)
                Return objCmd.ExecuteScalar()
            End Using
        End Function

        Public Shared Function GetDataTable(ByVal strSQL As String, ByVal ParamArray values() As Object) As DataTable
            Using objConn As IDbConnection = OpenConnection(), objCmd As IDbCommand = NewCommand(objConn, Nothing, strSQL, values)
                Dim dtResult As New DataTable()
                Using objReader As IDataReader = objCmd.ExecuteReader()
                    ' Filled by hand: DataTable.Load would carry over the declared key and VARCHAR lengths as constraints,
                    ' which SQLite itself doesn't enforce.
                    For intIndex As Integer = 0 To objReader.FieldCount - 1
                        dtResult.Columns.Add(objReader.GetName(intIndex), objReader.GetFieldType(intIndex))
                    Next
                    Dim objValues(objReader.FieldCount - 1) As Object
                    While objReader.Read()
                        objReader.GetValues(objValues)
                        dtResult.Rows.Add(objValues)
                    End While
                End Using
                Return dtResult
            End Using
        End Function

        ''' <summary>
        ''' Creates the SQLite database file from the shipped script Database\tecsystem.sql when the file is missing.
        ''' Returns False when the database can't be opened.
        ''' </summary>
        Public Shared Function EnsureDatabase() As Boolean
            Dim strType As String = CalnoRixRegReader.getDatabaseType()
            If strType = CalnoRixConstant.DatabaseType.SQLite Then
                Dim strFile As String = CalnoRixRegReader.getDatabaseDirectory() & CalnoRixRegReader.getDatabaseName() & ".db3"
                If Not File.Exists(strFile) Then
                    Directory.CreateDirectory(Path.GetDirectoryName(strFile))
                    Dim strScript As String = File.ReadAllText(Path.Combine(CalnoRixRegReader.ProgramDirectory(), "Database", "tecsystem.sql"))
                    Using objConn As IDbConnection = OpenConnection(), objCmd As IDbCommand = NewCommand(objConn, Nothing, strScript)
                        objCmd.ExecuteNonQuery()
                    End Using
                End If
            End If
            Using objConn As IDbConnection = OpenConnection()
                Return objConn.State = ConnectionState.Open
            End Using
        End Function
    End Class
End Namespace
