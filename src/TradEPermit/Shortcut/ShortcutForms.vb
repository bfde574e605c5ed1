Namespace Global.TradEPermit.Shortcut

    ''' <summary>The declarations of every kind, opened for editing.</summary>
    Public Class frmDeclarationEntryExplorer
        Inherits frmPermitExplorer

        Public Sub New()
            MyBase.New("Declarations", "IPTDEC", "INPDEC", "OUTDEC", "TNPDEC", "COODEC")
        End Sub
    End Class

    ''' <summary>The permits received for the login ID.</summary>
    Public Class frmInTrayExplorer
        Inherits frmPermitExplorer

        Public Sub New()
            MyBase.New("In-Tray by Login ID", "IPTPMT", "IPTUPT", "INPPMT", "INPUPT", "OUTPMT", "OUTUPT", "TNPPMT", "TNPUPT", "COODCI")
        End Sub
    End Class

    ''' <summary>The permits received for the mailbox ID.</summary>
    Public Class frmInTrayMailBoxIDExplorer
        Inherits frmPermitExplorer

        Public Sub New()
            MyBase.New("In-Tray by Mailbox ID", "IPTPMT", "IPTUPT", "INPPMT", "INPUPT", "OUTPMT", "OUTUPT", "TNPPMT", "TNPUPT", "COODCI")
            mblnByUser = False
            mblnByMailbox = True
        End Sub
    End Class
End Namespace
