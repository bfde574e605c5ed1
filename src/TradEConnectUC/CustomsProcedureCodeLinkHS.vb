Imports TradEConnectDC

Namespace Global.TradEConnectUC

    ''' <summary>
    ''' A customs procedure code of an HS short code (ttec_customs_procedure_code_link_hs), keyed by InhouseShortCode &amp;
    ''' AdditionalProcedureCode &amp; CustomsProcedureCode, with its processing codes (CustomsProcessingCodeLinkHSs).
    ''' </summary>
    Public Class CustomsProcedureCodeLinkHS
        Inherits BusinessBase

        Private Const PROCESSING_TABLE As String = "ttec_customs_processing_code_link_hs"
        ''' <summary>
        ''' The leading space lets the clause be appended straight after the table name.
        ''' </summary>
        Private Const PROCESSING_WHERE As String = " WHERE Inhouse_Short_Code = @p0 AND AdditionalProcedureCode = @p1 AND CustomsProcedureCode = @p2"

        ''' <summary>
        ''' The three key columns are passed in the same order that PROCESSING_WHERE binds its
        ''' parameters: InhouseShortCode, AdditionalProcedureCode, CustomsProcedureCode.
        ''' </summary>
        Public Sub New()
            MyBase.New("ttec_customs_procedure_code_link_hs", "Inhouse_Short_Code", "AdditionalProcedureCode", "CustomsProcedureCode")
        End Sub

        Private mstrInhouseShortCode As String
        Public Property InhouseShortCode() As String
            Get
                Return mstrInhouseShortCode
            End Get
            Set(ByVal Value As String)
                mstrInhouseShortCode = Value
            End Set
        End Property
        Private mstrAdditionalProcedureCode As String
        Public Property AdditionalProcedureCode() As String
            Get
                Return mstrAdditionalProcedureCode
            End Get
            Set(ByVal Value As String)
                mstrAdditionalProcedureCode = Value
            End Set
        End Property
        Private mstrCustomsProcedureCode As String
        Public Property CustomsProcedureCode() As String
            Get
                Return mstrCustomsProcedureCode
            End Get
            Set(ByVal Value As String)
                mstrCustomsProcedureCode = Value
            End Set
        End Property
        Private mstrDescription As String
        Public Property Description() As String
            Get
                Return mstrDescription
            End Get
            Set(ByVal Value As String)
                mstrDescription = Value
            End Set
        End Property
        Private mstrReleaseNumber As String
        Public Property ReleaseNumber() As String
            Get
                Return mstrReleaseNumber
            End Get
            Set(ByVal Value As String)
                mstrReleaseNumber = Value
            End Set
        End Property
        Private mdteReleaseDate As Date
        Public Property ReleaseDate() As Date
            Get
                Return mdteReleaseDate
            End Get
            Set(ByVal Value As Date)
                mdteReleaseDate = Value
            End Set
        End Property
        Private mstrPreviousReleaseNumber As String
        Public Property PreviousReleaseNumber() As String
            Get
                Return mstrPreviousReleaseNumber
            End Get
            Set(ByVal Value As String)
                mstrPreviousReleaseNumber = Value
            End Set
        End Property
        Private mdtePreviousReleaseDate As Date
        Public Property PreviousReleaseDate() As Date
            Get
                Return mdtePreviousReleaseDate
            End Get
            Set(ByVal Value As Date)
                mdtePreviousReleaseDate = Value
            End Set
        End Property
        Private mstrReferenceID As String
        Public Property ReferenceID() As String
            Get
                Return mstrReferenceID
            End Get
            Set(ByVal Value As String)
                mstrReferenceID = Value
            End Set
        End Property
        Private mdteEffectiveDate As Date
        Public Property EffectiveDate() As Date
            Get
                Return mdteEffectiveDate
            End Get
            Set(ByVal Value As Date)
                mdteEffectiveDate = Value
            End Set
        End Property
        Private mdteExpiryDate As Date
        Public Property ExpiryDate() As Date
            Get
                Return mdteExpiryDate
            End Get
            Set(ByVal Value As Date)
                mdteExpiryDate = Value
            End Set
        End Property
        ''' <summary>
        ''' Created empty, so Fill and SaveProcessingCodes can use the list at once, unless the
        ''' setter is later given Nothing.
        ''' </summary>
        Private mobjCustomsProcessingCodeLinkHSs As New List(Of CustomsProcessingCodeLinkHS)
        Public Property CustomsProcessingCodeLinkHSs() As List(Of CustomsProcessingCodeLinkHS)
            Get
                Return mobjCustomsProcessingCodeLinkHSs
            End Get
            Set(ByVal Value As List(Of CustomsProcessingCodeLinkHS))
                mobjCustomsProcessingCodeLinkHSs = Value
            End Set
        End Property

        Public Overrides Sub Fill(ByVal drRow As DataRow)
            ' The base fill runs first so that the three key properties are set before they are
            ' used to query the children.
            MyBase.Fill(drRow)
            ' Clearing first keeps a second Fill of the same object from doubling the list. For
            ' example, a record with 2 stored processing codes that is filled twice still holds 2.
            CustomsProcessingCodeLinkHSs.Clear()
            For Each drCode As DataRow In DBHelper.GetDataTable("SELECT * FROM " & PROCESSING_TABLE & PROCESSING_WHERE, _
                    InhouseShortCode, AdditionalProcedureCode, CustomsProcedureCode).Rows
                Dim objCode As New CustomsProcessingCodeLinkHS
                ' Each child is filled from its own row through its own Fill.
                objCode.Fill(drCode)
                CustomsProcessingCodeLinkHSs.Add(objCode)
            Next
        End Sub

        ''' <summary>Writes the processing codes under this record's key, replacing those stored.</summary>
        Private Sub SaveProcessingCodes()
            ' Deleting every stored child and writing the list back avoids comparing old and new
            ' lists. A child removed from the list is gone after the save, and an empty list
            ' leaves no children stored.
            DeleteProcessingCodes()
            For Each objCode As CustomsProcessingCodeLinkHS In CustomsProcessingCodeLinkHSs
                ' Copying the parent's three key parts onto each child keeps the children under
                ' this record, even when they were built without a key.
                objCode.InhouseShortCode = InhouseShortCode
                objCode.AdditionalProcedureCode = AdditionalProcedureCode
                objCode.CustomsProcedureCode = CustomsProcedureCode
                objCode.Save()
            Next
        End Sub

        Private Sub DeleteProcessingCodes()
            DBHelper.ExecuteNonQuery("DELETE FROM " & PROCESSING_TABLE & PROCESSING_WHERE, InhouseShortCode, AdditionalProcedureCode, CustomsProcedureCode)
        End Sub

        Public Overrides Sub Save()
            ' The children are written before the parent's own row.
            SaveProcessingCodes()
            MyBase.Save()
        End Sub

        Public Overrides Sub Update()
            ' Replaces the children in the same way as Save, then runs the base update of the
            ' parent row.
            SaveProcessingCodes()
            MyBase.Update()
        End Sub

        ''' <summary>Writes this record under its key, which the code updates pass as its three parts.</summary>
        Public Overloads Sub Update(ByVal strInhouseShortCode As String, ByVal strAdditionalProcedureCode As String, ByVal strCustomsProcedureCode As String)
            ' The key properties are replaced before Update runs, so the child delete, the child
            ' rewrite and the base update all use the passed key.
            InhouseShortCode = strInhouseShortCode
            AdditionalProcedureCode = strAdditionalProcedureCode
            CustomsProcedureCode = strCustomsProcedureCode
            Update()
        End Sub

        Public Overrides Sub Delete()
            ' The children are deleted first so that no processing code is left stored for a
            ' deleted procedure code.
            DeleteProcessingCodes()
            MyBase.Delete()
        End Sub
    End Class
End Namespace
