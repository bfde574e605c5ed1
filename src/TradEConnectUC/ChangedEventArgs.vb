Namespace Global.TradEConnectUC

    ''' <summary>
    ''' What ObjectChanged reports: a record added (saved new) or updated. The panels name the two kinds under several
    ''' names, so the synonyms share one value each.
    ''' </summary>
    Public Class ChangedEventArgs
        Inherits EventArgs

        Public Enum eChange
            Add = 1
            Added = 1
            ItemAdd = 1
            clnAdd = 1
            DBInsert = 1
            Update = 2
            Updated = 2
            ItemEdit = 2
            clnUpdate = 2
            Modify = 2
            Edited = 2
            DBUpdate = 2
        End Enum

        Private mobjChange As eChange
        Public Property Change() As eChange
            Get
                Return mobjChange
            End Get
            Set(ByVal Value As eChange)
                mobjChange = Value
            End Set
        End Property

        Public Sub New(ByVal enmChange As eChange)
            Change = enmChange
        End Sub
    End Class
End Namespace
