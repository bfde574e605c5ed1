Imports TradEConnectDC

Namespace Global.TradEConnectUC

    ''' <summary>The system configuration of a company (ttec_configuration_code), keyed by CompanyCRNumber.</summary>
    Public Class Configuration
        ''' <summary>
        ''' Every string field starts as "" rather than Nothing, so a Configuration that was never
        ''' loaded still passes empty strings, not nulls, to Save and Update.
        ''' </summary>
        Private mstrCompanyCRNumber As String = ""
        Public Property CompanyCRNumber() As String
            Get
                Return mstrCompanyCRNumber
            End Get
            Set(ByVal Value As String)
                mstrCompanyCRNumber = Value
            End Set
        End Property
        Private mstrCompanyName1 As String = ""
        Public Property CompanyName1() As String
            Get
                Return mstrCompanyName1
            End Get
            Set(ByVal Value As String)
                mstrCompanyName1 = Value
            End Set
        End Property
        Private mstrCompanyName2 As String = ""
        Public Property CompanyName2() As String
            Get
                Return mstrCompanyName2
            End Get
            Set(ByVal Value As String)
                mstrCompanyName2 = Value
            End Set
        End Property
        Private mstrCommunicationDirectory As String = ""
        Public Property CommunicationDirectory() As String
            Get
                Return mstrCommunicationDirectory
            End Get
            Set(ByVal Value As String)
                mstrCommunicationDirectory = Value
            End Set
        End Property
        ''' <summary>
        ''' GSTRate is kept as a string: LoadRecord copies it in and Save and Update write it back
        ''' unchanged, and nothing in this class parses or checks it as a number.
        ''' </summary>
        Private mstrGSTRate As String = ""
        Public Property GSTRate() As String
            Get
                Return mstrGSTRate
            End Get
            Set(ByVal Value As String)
                mstrGSTRate = Value
            End Set
        End Property

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Sets the key and nothing else; the other properties stay "" until LoadRecord copies them
        ''' in.
        ''' </summary>
        Public Sub New(ByVal strCompanyCRNumber As String)
            CompanyCRNumber = strCompanyCRNumber
        End Sub

        Public Sub LoadRecord()
            ' The read goes through ConfigurationDC by CompanyCRNumber, so that key must be set
            ' before calling. The four copied fields overwrite whatever this object held.
            Dim strConfig As TradEConnectShared.Structures.structConfiguration = New ConfigurationDC().LoadRecord(CompanyCRNumber)
            CompanyName1 = strConfig.CompanyName1
            CompanyName2 = strConfig.CompanyName2
            CommunicationDirectory = strConfig.CommunicationDirectory
            GSTRate = strConfig.GSTRate
        End Sub

        Public Sub Save()
            ' Configuration does not inherit BusinessBase and writes its own SQL. The arguments
            ' fill @p0 to @p5 in the order given, with Now as Time_Stamp, so the value list must
            ' stay in step with the placeholders. Save always inserts and does not look for an
            ' existing row first.
            DBHelper.ExecuteNonQuery("INSERT INTO ttec_configuration_code (Company_CR_Number, Company_Name_1, Company_Name_2, " &
                "Communication_Directory, GST_Rate, Time_Stamp) VALUES (@p0, @p1, @p2, @p3, @p4, @p5)", CompanyCRNumber,
                CompanyName1, CompanyName2, CommunicationDirectory, GSTRate, Now)
        End Sub

        Public Sub Update()
            ' Takes the same argument list as Save, so @p0 (CompanyCRNumber) appears only in the
            ' WHERE clause and the key itself is never changed. A CR number with no stored row
            ' updates nothing.
            DBHelper.ExecuteNonQuery("UPDATE ttec_configuration_code SET Company_Name_1 = @p1, Company_Name_2 = @p2, " &
                "Communication_Directory = @p3, GST_Rate = @p4, Time_Stamp = @p5 WHERE Company_CR_Number = @p0", CompanyCRNumber,
                CompanyName1, CompanyName2, CommunicationDirectory, GSTRate, Now)
        End Sub
    End Class
End Namespace
