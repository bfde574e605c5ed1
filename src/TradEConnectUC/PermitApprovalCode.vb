Namespace Global.TradEConnectUC

    ''' <summary>A permit condition code (ttec_permit_approval_code), keyed by CASCPermitCode.</summary>
    Public Class PermitApprovalCode
        Inherits BusinessBase

        ''' <summary>
        ''' Registers the table ttec_permit_approval_code with CASC_Permit_Code as its key column.
        ''' The property CASCPermitCode pairs with that column and is the key the edit form uses.
        ''' </summary>
        Public Sub New()
            MyBase.New("ttec_permit_approval_code", "CASC_Permit_Code")
        End Sub

        Private mstrCASCPermitCode As String
        Public Property CASCPermitCode() As String
            Get
                Return mstrCASCPermitCode
            End Get
            Set(ByVal Value As String)
                mstrCASCPermitCode = Value
            End Set
        End Property
        ''' <summary>
        ''' The condition text for the code. It is a String left as Nothing until set.
        ''' </summary>
        Private mstrCASCPermitCondition As String
        Public Property CASCPermitCondition() As String
            Get
                Return mstrCASCPermitCondition
            End Get
            Set(ByVal Value As String)
                mstrCASCPermitCondition = Value
            End Set
        End Property

        ''' <summary>The edit form of a Permit Condition Code: adds or updates the record it is given.</summary>
        Public Class frmPermitApprovalCode
            Inherits CalnoRix.Windows.Control.Base.frmCodeMaintenance

            ''' <summary>
            ''' Gives the base form the caption Permit Condition Code, the record and CASCPermitCode
            ''' as its only key field.
            ''' </summary>
            Public Sub New(ByVal objRecord As PermitApprovalCode)
                MyBase.New("Permit Condition Code", objRecord, New String() {"CASCPermitCode"})
            End Sub
        End Class
    End Class
End Namespace
