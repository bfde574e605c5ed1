Namespace Global.TradEPermit.CertificateOfOrigin

    ''' <summary>
    ''' Shows and saves the certificate of origin it is given.
    ''' </summary>
    Public Class frmCertificateOfOriginDeclaration
        Inherits frmPermitDeclaration

        Public Sub New(ByVal objCertificateOfOrigin As TradEPermit.UC.CertificateOfOrigin)
            MyBase.New(objCertificateOfOrigin)
        End Sub
    End Class

    Public Class frmCertificateOfOriginExplorer
        Inherits frmPermitExplorer

        ''' <summary>
        ''' Lists only COODEC messages, the declarations, while the approval explorer below lists
        ''' the COODCI permits.
        ''' </summary>
        Public Sub New()
            MyBase.New("COODEC - C.O Declarations", "COODEC")
        End Sub
    End Class

    Public Class frmCertificateOfOriginApprovalExplorer
        Inherits frmPermitExplorer

        Public Sub New()
            MyBase.New("COODCI - C.O Permits", "COODCI")
        End Sub
    End Class
End Namespace
