Namespace Global.TradEConnectUC

    ''' <summary>The processing codes of a customs procedure code (ttec_customs_processing_code_link_hs).</summary>
    Public Class CustomsProcessingCodeLinkHS
        Inherits BusinessBase

        Public Sub New()
            ' Uses four key columns: the parent's three plus ProcessingCodeOne. ProcessingCodeTwo
            ' and ProcessingCodeThree are therefore plain values and not part of the key.
            MyBase.New("ttec_customs_processing_code_link_hs", "Inhouse_Short_Code", "AdditionalProcedureCode", "CustomsProcedureCode", "ProcessingCodeOne")
        End Sub

        ''' <summary>
        ''' CustomsProcedureCodeLinkHS.SaveProcessingCodes overwrites the three parent key
        ''' properties before each Save. Values that a caller sets here are replaced when the child
        ''' is saved through its parent.
        ''' </summary>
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
        ''' <summary>
        ''' ProcessingCodeOne is the last key part, so it is what tells apart the children of one
        ''' procedure code. Two children with the same value would share one key.
        ''' </summary>
        Private mstrProcessingCodeOne As String
        Public Property ProcessingCodeOne() As String
            Get
                Return mstrProcessingCodeOne
            End Get
            Set(ByVal Value As String)
                mstrProcessingCodeOne = Value
            End Set
        End Property
        ''' <summary>
        ''' ProcessingCodeTwo and ProcessingCodeThree are Nothing until filled or set, and they are
        ''' written along with the row.
        ''' </summary>
        Private mstrProcessingCodeTwo As String
        Public Property ProcessingCodeTwo() As String
            Get
                Return mstrProcessingCodeTwo
            End Get
            Set(ByVal Value As String)
                mstrProcessingCodeTwo = Value
            End Set
        End Property
        Private mstrProcessingCodeThree As String
        Public Property ProcessingCodeThree() As String
            Get
                Return mstrProcessingCodeThree
            End Get
            Set(ByVal Value As String)
                mstrProcessingCodeThree = Value
            End Set
        End Property
    End Class
End Namespace
