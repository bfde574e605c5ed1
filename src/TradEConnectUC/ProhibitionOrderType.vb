Namespace Global.TradEConnectUC

    ''' <summary>A prohibition order type (ttec_prohibition_order_type), keyed by POTypeCode.</summary>
    Public Class ProhibitionOrderType
        Inherits BusinessBase

        ''' <summary>
        ''' Registers the table ttec_prohibition_order_type with PO_Type_Code as its key column.
        ''' That column pairs with the POTypeCode property, which the edit form below uses as its
        ''' key.
        ''' </summary>
        Public Sub New()
            MyBase.New("ttec_prohibition_order_type", "PO_Type_Code")
        End Sub

        Private mstrPOTypeCode As String
        Public Property POTypeCode() As String
            Get
                Return mstrPOTypeCode
            End Get
            Set(ByVal Value As String)
                mstrPOTypeCode = Value
            End Set
        End Property
        ''' <summary>
        ''' Description text for the type code, Nothing until assigned.
        ''' </summary>
        Private mstrPOTypeDescription As String
        Public Property POTypeDescription() As String
            Get
                Return mstrPOTypeDescription
            End Get
            Set(ByVal Value As String)
                mstrPOTypeDescription = Value
            End Set
        End Property

        ''' <summary>The edit form of a PO Type Code: adds or updates the record it is given.</summary>
        Public Class frmProhibitionOrderType
            Inherits CalnoRix.Windows.Control.Base.frmCodeMaintenance

            ''' <summary>
            ''' Passes the caption PO Type Code, the record and a key list holding only POTypeCode
            ''' to the base form.
            ''' </summary>
            Public Sub New(ByVal objRecord As ProhibitionOrderType)
                MyBase.New("PO Type Code", objRecord, New String() {"POTypeCode"})
            End Sub
        End Class
    End Class
End Namespace
