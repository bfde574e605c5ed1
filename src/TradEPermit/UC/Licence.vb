Namespace Global.TradEPermit.UC

    ''' <summary>
    ''' Holds an IDNumber plus the JobNumber, CRNumber, UserID and SequenceNumber properties. Unlike
    ''' the item-level records in this namespace, it has no ItemNumber.
    ''' </summary>
    Public Class Licence
        Inherits PermitRecord

        Private mstrCRNumber As String
        Public Property CRNumber() As String
            Get
                Return mstrCRNumber
            End Get
            Set(ByVal Value As String)
                mstrCRNumber = Value
            End Set
        End Property
        ''' <summary>
        ''' IDNumber is a String, so leading zeros and letters are kept exactly as typed; no format
        ''' check is applied.
        ''' </summary>
        Private mstrIDNumber As String
        Public Property IDNumber() As String
            Get
                Return mstrIDNumber
            End Get
            Set(ByVal Value As String)
                mstrIDNumber = Value
            End Set
        End Property
        Private mstrJobNumber As String
        Public Property JobNumber() As String
            Get
                Return mstrJobNumber
            End Get
            Set(ByVal Value As String)
                mstrJobNumber = Value
            End Set
        End Property
        ''' <summary>
        ''' The only Integer property here. The class never assigns it, so several Licence objects
        ''' built without setting it will all read 0.
        ''' </summary>
        Private mintSequenceNumber As Integer
        Public Property SequenceNumber() As Integer
            Get
                Return mintSequenceNumber
            End Get
            Set(ByVal Value As Integer)
                mintSequenceNumber = Value
            End Set
        End Property
        Private mstrUserID As String
        Public Property UserID() As String
            Get
                Return mstrUserID
            End Get
            Set(ByVal Value As String)
                mstrUserID = Value
            End Set
        End Property
    End Class
End Namespace
