Imports TradEConnectDC

Namespace Global.TradEConnectUC

    ''' <summary>The TradeNet mailbox that receives one kind of message (ttec_recipient_mailbox), keyed by ModuleName.</summary>
    Public Class RecipientMailbox
        ''' <summary>
        ''' Starts as an empty string rather than Nothing. If LoadRecord is called before ModuleName
        ''' is set, it queries with an empty module name.
        ''' </summary>
        Private mstrModuleName As String = ""
        Public Property ModuleName() As String
            Get
                Return mstrModuleName
            End Get
            Set(ByVal Value As String)
                mstrModuleName = Value
            End Set
        End Property
        Private mstrPrimaryRecipientMailbox As String = ""
        Public Property PrimaryRecipientMailbox() As String
            Get
                Return mstrPrimaryRecipientMailbox
            End Get
            Set(ByVal Value As String)
                mstrPrimaryRecipientMailbox = Value
            End Set
        End Property

        ''' <summary>Loads the mailbox of ModuleName; a module with none is an error.</summary>
        Public Sub LoadRecord()
            Dim objMailbox As Object = DBHelper.ExecuteScalar("SELECT Primary_Recipient_Mailbox FROM ttec_recipient_mailbox " &
                "WHERE Module_Name = @p0", ModuleName)
            ' A Nothing result and a DBNull value both raise the same error.
            ' PrimaryRecipientMailbox is therefore only changed when a real value comes back.
            If objMailbox Is Nothing OrElse IsDBNull(objMailbox) Then
                Throw New CalnoRix.Utilities.CalnoRixException("No recipient mailbox for module " & ModuleName & ".")
            End If
            ' CStr is only reached with a non-null value, so this conversion never meets DBNull.
            PrimaryRecipientMailbox = CStr(objMailbox)
        End Sub
    End Class
End Namespace
