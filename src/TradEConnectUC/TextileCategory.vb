Namespace Global.TradEConnectUC

    ''' <summary>A textile category of a country (ttec_textile_category_code), keyed by CategoryCode &amp; Country.</summary>
    Public Class TextileCategory
        Inherits BusinessBase

        ''' <summary>
        ''' Creates an empty record; the base receives the table name, then the key columns
        ''' Category_Code and Country, in the same order as the key properties the edit form lists.
        ''' </summary>
        Public Sub New()
            MyBase.New("ttec_textile_category_code", "Category_Code", "Country")
        End Sub

        ''' <summary>
        ''' First key part, mapped to Category_Code; it holds Nothing until set, and the setter
        ''' stores any value without trimming or checking it.
        ''' </summary>
        Private mstrCategoryCode As String
        Public Property CategoryCode() As String
            Get
                Return mstrCategoryCode
            End Get
            Set(ByVal Value As String)
                mstrCategoryCode = Value
            End Set
        End Property
        ''' <summary>
        ''' Second key part, mapped to the Country column; the same category code may appear once
        ''' per country.
        ''' </summary>
        Private mstrCountry As String
        Public Property Country() As String
            Get
                Return mstrCountry
            End Get
            Set(ByVal Value As String)
                mstrCountry = Value
            End Set
        End Property
        ''' <summary>
        ''' Stored as free text; this class does not look the value up among unit of measurement
        ''' codes.
        ''' </summary>
        Private mstrUOM As String
        Public Property UOM() As String
            Get
                Return mstrUOM
            End Get
            Set(ByVal Value As String)
                mstrUOM = Value
            End Set
        End Property
        ''' <summary>
        ''' Boolean defaults to False, so a new record reads as having no quota until the flag is
        ''' set.
        ''' </summary>
        Private mbolQuotaIndicator As Boolean
        Public Property QuotaIndicator() As Boolean
            Get
                Return mbolQuotaIndicator
            End Get
            Set(ByVal Value As Boolean)
                mbolQuotaIndicator = Value
            End Set
        End Property
        ''' <summary>
        ''' First of thirteen separate description lines, Desc1 to Desc13; none is required, none is
        ''' checked, and adding a fourteenth needs its own field and property.
        ''' </summary>
        Private mstrDesc1 As String
        Public Property Desc1() As String
            Get
                Return mstrDesc1
            End Get
            Set(ByVal Value As String)
                mstrDesc1 = Value
            End Set
        End Property
        Private mstrDesc2 As String
        Public Property Desc2() As String
            Get
                Return mstrDesc2
            End Get
            Set(ByVal Value As String)
                mstrDesc2 = Value
            End Set
        End Property
        Private mstrDesc3 As String
        Public Property Desc3() As String
            Get
                Return mstrDesc3
            End Get
            Set(ByVal Value As String)
                mstrDesc3 = Value
            End Set
        End Property
        Private mstrDesc4 As String
        Public Property Desc4() As String
            Get
                Return mstrDesc4
            End Get
            Set(ByVal Value As String)
                mstrDesc4 = Value
            End Set
        End Property
        Private mstrDesc5 As String
        Public Property Desc5() As String
            Get
                Return mstrDesc5
            End Get
            Set(ByVal Value As String)
                mstrDesc5 = Value
            End Set
        End Property
        ''' <summary>
        ''' The description lines are not joined or shifted; clearing one leaves a gap rather than
        ''' moving later lines up.
        ''' </summary>
        Private mstrDesc6 As String
        Public Property Desc6() As String
            Get
                Return mstrDesc6
            End Get
            Set(ByVal Value As String)
                mstrDesc6 = Value
            End Set
        End Property
        Private mstrDesc7 As String
        Public Property Desc7() As String
            Get
                Return mstrDesc7
            End Get
            Set(ByVal Value As String)
                mstrDesc7 = Value
            End Set
        End Property
        Private mstrDesc8 As String
        Public Property Desc8() As String
            Get
                Return mstrDesc8
            End Get
            Set(ByVal Value As String)
                mstrDesc8 = Value
            End Set
        End Property
        Private mstrDesc9 As String
        Public Property Desc9() As String
            Get
                Return mstrDesc9
            End Get
            Set(ByVal Value As String)
                mstrDesc9 = Value
            End Set
        End Property
        Private mstrDesc10 As String
        Public Property Desc10() As String
            Get
                Return mstrDesc10
            End Get
            Set(ByVal Value As String)
                mstrDesc10 = Value
            End Set
        End Property
        Private mstrDesc11 As String
        Public Property Desc11() As String
            Get
                Return mstrDesc11
            End Get
            Set(ByVal Value As String)
                mstrDesc11 = Value
            End Set
        End Property
        Private mstrDesc12 As String
        Public Property Desc12() As String
            Get
                Return mstrDesc12
            End Get
            Set(ByVal Value As String)
                mstrDesc12 = Value
            End Set
        End Property
        Private mstrDesc13 As String
        Public Property Desc13() As String
            Get
                Return mstrDesc13
            End Get
            Set(ByVal Value As String)
                mstrDesc13 = Value
            End Set
        End Property

        ''' <summary>The edit form of a Textile Category Code: adds or updates the record it is given.</summary>
        Public Class frmTextileCategory
            Inherits CalnoRix.Windows.Control.Base.frmCodeMaintenance

            ''' <summary>
            ''' Passes the caption, the record and the key property names; these strings are spelled
            ''' as CategoryCode and Country, so renaming either property means editing them here
            ''' too.
            ''' </summary>
            Public Sub New(ByVal objRecord As TextileCategory)
                MyBase.New("Textile Category Code", objRecord, New String() {"CategoryCode", "Country"})
            End Sub
        End Class
    End Class
End Namespace
