' Placeholder (owned by issue 6): ChangedEventArgs, with only the members its callers use
Namespace Global.TradEConnectUC

    Public Class ChangedEventArgs
        Inherits EventArgs
        Public Enum eChange
            Add = 0
            Added = 0
            clnAdd = 0
            DBInsert = 0
            ItemAdd = 0
            Update = 1
            Updated = 1
            Edited = 1
            Modify = 1
            clnUpdate = 1
            DBUpdate = 1
            ItemEdit = 1
        End Enum
        Public Property Change As Object
    End Class
End Namespace
