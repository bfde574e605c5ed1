Namespace Global.TradEPermit.UC

    ''' <summary>
    ''' Element type of ItemCASCProduct.ItemCASCProductAdditionals. It repeats that parent's key
    ''' properties in its own fields instead of holding a reference back to the parent.
    ''' </summary>
    Public Class ItemCASCProductAdditional
        Inherits PermitRecord

        ''' <summary>
        ''' Integer fields start at 0 and the setter accepts any value, so a 0 cannot be told apart
        ''' from a number that was never assigned. Nothing here stops siblings from sharing the same
        ''' number.
        ''' </summary>
        Private mintAdditionalSequenceNumber As Integer
        Public Property AdditionalSequenceNumber() As Integer
            Get
                Return mintAdditionalSequenceNumber
            End Get
            Set(ByVal Value As Integer)
                mintAdditionalSequenceNumber = Value
            End Set
        End Property
        ''' <summary>
        ''' The three codes are declared in alphabetical order (One, Three, Two), so their position
        ''' in the file is not their numeric order. Each is an independent String that may be
        ''' Nothing while the others are set.
        ''' </summary>
        Private mstrCASCCodeOne As String
        Public Property CASCCodeOne() As String
            Get
                Return mstrCASCCodeOne
            End Get
            Set(ByVal Value As String)
                mstrCASCCodeOne = Value
            End Set
        End Property
        Private mstrCASCCodeThree As String
        Public Property CASCCodeThree() As String
            Get
                Return mstrCASCCodeThree
            End Get
            Set(ByVal Value As String)
                mstrCASCCodeThree = Value
            End Set
        End Property
        Private mstrCASCCodeTwo As String
        Public Property CASCCodeTwo() As String
            Get
                Return mstrCASCCodeTwo
            End Get
            Set(ByVal Value As String)
                mstrCASCCodeTwo = Value
            End Set
        End Property
        ''' <summary>
        ''' Duplicates the parent's CASCProductCode. Being added to the parent's list does not copy
        ''' the value, so the two agree only if the caller sets both.
        ''' </summary>
        Private mstrCASCProductCode As String
        Public Property CASCProductCode() As String
            Get
                Return mstrCASCProductCode
            End Get
            Set(ByVal Value As String)
                mstrCASCProductCode = Value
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
        ''' <summary>
        ''' A single description String; unlike ItemDescription and ItemCertificateDescription there
        ''' is no numbered series here, only this one field.
        ''' </summary>
        Private mstrEndUseDescription1 As String
        Public Property EndUseDescription1() As String
            Get
                Return mstrEndUseDescription1
            End Get
            Set(ByVal Value As String)
                mstrEndUseDescription1 = Value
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
        ''' <summary>
        ''' Separate from AdditionalSequenceNumber; the two are independent Integers, and setting
        ''' one never changes the other.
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
