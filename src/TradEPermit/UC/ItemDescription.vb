Namespace Global.TradEPermit.UC

    ''' <summary>
    ''' Like ItemCertificateDescription but with eleven description strings instead of five. Every
    ''' property is a bare field accessor, so each value is returned exactly as the caller set it.
    ''' </summary>
    Public Class ItemDescription
        Inherits PermitRecord

        ''' <summary>
        ''' CRNumber, JobNumber and UserID are the same three strings that Outward's constructor
        ''' passes to Declaration. This class declares no constructor, so they stay Nothing until
        ''' assigned.
        ''' </summary>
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
        ''' The fields are declared alphabetically, which puts Description10 and Description11
        ''' between Description1 and Description2; look for them by name, not by position.
        ''' </summary>
        Private mstrDescription1 As String
        Public Property Description1() As String
            Get
                Return mstrDescription1
            End Get
            Set(ByVal Value As String)
                mstrDescription1 = Value
            End Set
        End Property
        ''' <summary>
        ''' Each of the eleven is stored independently, and nothing requires them to be filled in
        ''' sequence, so Description10 can hold text while Description2 is Nothing.
        ''' </summary>
        Private mstrDescription10 As String
        Public Property Description10() As String
            Get
                Return mstrDescription10
            End Get
            Set(ByVal Value As String)
                mstrDescription10 = Value
            End Set
        End Property
        Private mstrDescription11 As String
        Public Property Description11() As String
            Get
                Return mstrDescription11
            End Get
            Set(ByVal Value As String)
                mstrDescription11 = Value
            End Set
        End Property
        ''' <summary>
        ''' Description2 through Description9 follow here. Code that copies or validates the whole
        ''' set must list all eleven properties by hand, because there is no indexed accessor.
        ''' </summary>
        Private mstrDescription2 As String
        Public Property Description2() As String
            Get
                Return mstrDescription2
            End Get
            Set(ByVal Value As String)
                mstrDescription2 = Value
            End Set
        End Property
        Private mstrDescription3 As String
        Public Property Description3() As String
            Get
                Return mstrDescription3
            End Get
            Set(ByVal Value As String)
                mstrDescription3 = Value
            End Set
        End Property
        Private mstrDescription4 As String
        Public Property Description4() As String
            Get
                Return mstrDescription4
            End Get
            Set(ByVal Value As String)
                mstrDescription4 = Value
            End Set
        End Property
        Private mstrDescription5 As String
        Public Property Description5() As String
            Get
                Return mstrDescription5
            End Get
            Set(ByVal Value As String)
                mstrDescription5 = Value
            End Set
        End Property
        Private mstrDescription6 As String
        Public Property Description6() As String
            Get
                Return mstrDescription6
            End Get
            Set(ByVal Value As String)
                mstrDescription6 = Value
            End Set
        End Property
        Private mstrDescription7 As String
        Public Property Description7() As String
            Get
                Return mstrDescription7
            End Get
            Set(ByVal Value As String)
                mstrDescription7 = Value
            End Set
        End Property
        Private mstrDescription8 As String
        Public Property Description8() As String
            Get
                Return mstrDescription8
            End Get
            Set(ByVal Value As String)
                mstrDescription8 = Value
            End Set
        End Property
        Private mstrDescription9 As String
        Public Property Description9() As String
            Get
                Return mstrDescription9
            End Get
            Set(ByVal Value As String)
                mstrDescription9 = Value
            End Set
        End Property
        ''' <summary>
        ''' A free String, not an Enum: any value is accepted, and this class does not use it to
        ''' limit which Description fields may be set.
        ''' </summary>
        Private mstrDescriptionType As String
        Public Property DescriptionType() As String
            Get
                Return mstrDescriptionType
            End Get
            Set(ByVal Value As String)
                mstrDescriptionType = Value
            End Set
        End Property
        ''' <summary>
        ''' ItemNumber and SequenceNumber are Integers that start at 0 and are never derived here;
        ''' two records may hold identical values without complaint.
        ''' </summary>
        Private mintItemNumber As Integer
        Public Property ItemNumber() As Integer
            Get
                Return mintItemNumber
            End Get
            Set(ByVal Value As Integer)
                mintItemNumber = Value
            End Set
        End Property
        ''' <summary>
        ''' JobNumber is the first of the shared keys; both an empty string and Nothing are accepted
        ''' and stored as given.
        ''' </summary>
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
        ''' SequenceNumber is a plain Integer store. Ordering several descriptions of one item by it
        ''' is left to the caller, since this class has no comparison or sort.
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
