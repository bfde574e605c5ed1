Imports TradEConnectDC

Namespace Global.TradEConnectUC

    ''' <summary>
    ''' The common base of the code-table managers: a cached dictionary of every record of one table, keyed by the
    ''' record's Key. GetInstance returns the cache (loading it once), GetInstanceRefresh reloads it; a record of the
    ''' table saved or deleted is added to or removed from the cache; Item answers Nothing for an unknown key; For Each
    ''' gives DictionaryEntry items whose Value is the record.
    ''' </summary>
    Public MustInherit Class BusinessMgr(Of TMgr As {BusinessMgr(Of TMgr, TObj), New}, TObj As {BusinessBase, New})
        Inherits DictionaryBase

        Private Shared mobjInstance As TMgr

        ''' <summary>The table read; by default the record's own.</summary>
        Protected Overridable ReadOnly Property TableName() As String
            Get
                Return New TObj().TableName
            End Get
        End Property

        Shared Sub New()
            AddHandler BusinessBase.Written, AddressOf RecordWritten
        End Sub

        Private Shared Sub RecordWritten(ByVal objRecord As BusinessBase, ByVal bolDeleted As Boolean)
            If mobjInstance Is Nothing OrElse Not TypeOf objRecord Is TObj Then
                Return
            End If
            If Not String.Equals(objRecord.TableName, mobjInstance.TableName, StringComparison.OrdinalIgnoreCase) Then
                Return
            End If
            If bolDeleted Then
                mobjInstance.Remove(objRecord.Key)
            Else
                mobjInstance.Add(CType(objRecord, TObj))
            End If
        End Sub

        Public Shared Function GetInstance() As TMgr
            If mobjInstance Is Nothing Then GetInstanceRefresh()
            Return mobjInstance
        End Function

        Public Shared Sub GetInstanceRefresh()
            Dim objMgr As New TMgr
            For Each drRow As DataRow In DBHelper.GetDataTable("SELECT * FROM " & objMgr.TableName).Rows
                Dim objRecord As New TObj
                objRecord.TableName = objMgr.TableName
                objRecord.Fill(drRow)
                objMgr.Add(objRecord)
            Next
            mobjInstance = objMgr
        End Sub

        Default Public ReadOnly Property Item(ByVal strKey As String) As TObj
            Get
                Return CType(Dictionary(strKey), TObj)
            End Get
        End Property

        Public Sub Add(ByVal objRecord As TObj)
            Dictionary(objRecord.Key) = objRecord
        End Sub

        Public Sub Remove(ByVal strKey As String)
            Dictionary.Remove(strKey)
        End Sub
    End Class
End Namespace
