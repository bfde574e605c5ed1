Imports System.IO
Imports ExcelDataReader

''' <summary>
''' Reads a sheet of an .xls workbook (ExcelDataReader) the way Jet OLE DB with Excel 8.0 gave it to the code: the
''' first row gives the column names (blank ones become F1, F2, ... by position), numbers come as Double, dates as
''' Date, text as String and blank cells as DBNull; wholly blank rows are left out.
''' </summary>
Public Module CalnoRixExcelUtilities

    Public Function fn_DirectFetchExcelFile(ByVal vstrFileName As String, ByVal vstrSheetName As String, ByRef LDT_Table As DataTable) As Boolean
        Using objStream As New FileStream(vstrFileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite), _
              objReader As IExcelDataReader = ExcelReaderFactory.CreateReader(objStream)
            Do
                If String.Equals(objReader.Name, vstrSheetName, StringComparison.OrdinalIgnoreCase) Then
                    LDT_Table = New DataTable(vstrSheetName)
                    If Not objReader.Read() Then Return True
                    For intCol As Integer = 0 To objReader.FieldCount - 1
                        Dim strName As String = Convert.ToString(objReader.GetValue(intCol)).Trim
                        If strName = "" OrElse LDT_Table.Columns.Contains(strName) Then strName = "F" & (intCol + 1)
                        LDT_Table.Columns.Add(strName, GetType(Object))
                    Next
                    Do While objReader.Read()
                        Dim objValues(LDT_Table.Columns.Count - 1) As Object
                        Dim bolBlank As Boolean = True
                        For intCol As Integer = 0 To objValues.Length - 1
                            Dim objValue As Object = Nothing
                            If intCol < objReader.FieldCount Then
                                objValue = objReader.GetValue(intCol)
                            End If
                            If objValue Is Nothing OrElse (TypeOf objValue Is String AndAlso CStr(objValue) = "") Then
                                objValues(intCol) = DBNull.Value
                            Else
                                objValues(intCol) = objValue
                                bolBlank = False
                            End If
                        Next
                        If Not bolBlank Then LDT_Table.Rows.Add(objValues)
                    Loop
                    Return True
                End If
            Loop While objReader.NextResult()
        End Using
        Throw New ArgumentException("The sheet '" & vstrSheetName & "' is not in " & vstrFileName & ".")
    End Function
End Module
