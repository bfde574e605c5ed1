Namespace Global.TradEPermit.UC

    Public Class ItemCASCProduct
        Inherits PermitRecord

        ''' <summary>
        ''' Created with the object, so the list starts empty rather than Nothing, and no code in
        ''' this class reassigns it; the read-only property therefore always returns this same
        ''' instance.
        ''' </summary>
        Private mobjItemCASCProductAdditionals As New List(Of ItemCASCProductAdditional)
        ''' <summary>
        ''' ReadOnly stops callers from replacing the list but not from changing it: Add, Remove and
        ''' Clear act on this object's own children directly. Adding a child copies none of the key
        ''' properties below into it.
        ''' </summary>
        Public ReadOnly Property ItemCASCProductAdditionals() As List(Of ItemCASCProductAdditional)
            Get
                Return mobjItemCASCProductAdditionals
            End Get
        End Property
        Private mstrCASCProductCode As String
        Public Property CASCProductCode() As String
            Get
                Return mstrCASCProductCode
            End Get
            Set(ByVal Value As String)
                mstrCASCProductCode = Value
            End Set
        End Property
        ''' <summary>
        ''' Double cannot hold most decimal fractions exactly, so a value such as 0.1 is stored as
        ''' the nearest binary value; compare with a tolerance rather than with =.
        ''' </summary>
        Private mdblCASCProductQuantity As Double
        Public Property CASCProductQuantity() As Double
            Get
                Return mdblCASCProductQuantity
            End Get
            Set(ByVal Value As Double)
                mdblCASCProductQuantity = Value
            End Set
        End Property
        Private mstrCASCProductUOM As String
        Public Property CASCProductUOM() As String
            Get
                Return mstrCASCProductUOM
            End Get
            Set(ByVal Value As String)
                mstrCASCProductUOM = Value
            End Set
        End Property
        Private mstrCRNumber As String
        Public Property CRNumber() As String
            Get
                Return mstrCRNumber
            End Get
            Set(ByVal Value As String)
                mstrCRNumber = Value
            End Set
        End Property
        Private mintItemNumber As Integer
        Public Property ItemNumber() As Integer
            Get
                Return mintItemNumber
            End Get
            Set(ByVal Value As Integer)
                mintItemNumber = Value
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
