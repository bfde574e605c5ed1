Namespace Global.CalnoRix.Utilities

    ''' <summary>Values shared by every part of the program.</summary>
    Public Class CalnoRixConstant
        ''' <summary>The "no date" value stored where a date is blank.</summary>
        Public Shared ReadOnly Property MinDate() As Date
            Get
                Return #1/1/1900#
            End Get
        End Property

        ''' <summary>The database types getDatabaseType answers.</summary>
        Public Class DatabaseType
            Public Const SQLite As String = "SQLite"
            Public Const SQLEXPRESS As String = "SQLEXPRESS"
        End Class
    End Class
End Namespace
