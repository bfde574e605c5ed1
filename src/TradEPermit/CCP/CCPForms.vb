Namespace Global.TradEPermit.CCP

    ''' <summary>The CCP explorers: the permits and update permits of one kind for the CR number.</summary>
    Public Class frmIPT_CCPExplorer
        Inherits frmPermitExplorer

        ''' <summary>
        ''' The base takes a caption followed by the message types to list, here a permit type and
        ''' its update permit type.
        ''' </summary>
        Public Sub New()
            MyBase.New("IPTPMT/IPTUPT CCP Explorer", "IPTPMT", "IPTUPT")
        End Sub
    End Class

    Public Class frmINP_CCPExplorer
        Inherits frmPermitExplorer

        Public Sub New()
            MyBase.New("INPPMT/INPUPT CCP Explorer", "INPPMT", "INPUPT")
        End Sub
    End Class

    Public Class frmTNP_CCPExplorer
        Inherits frmPermitExplorer

        Public Sub New()
            MyBase.New("TNPPMT/TNPUPT CCP Explorer", "TNPPMT", "TNPUPT")
        End Sub
    End Class

    Public Class frmOUT_CCPExplorer
        Inherits frmPermitExplorer

        Public Sub New()
            MyBase.New("OUTPMT/OUTUPT CCP Explorer", "OUTPMT", "OUTUPT")
        End Sub
    End Class

    ''' <summary>
    ''' Only one message type is passed, because certificate of origin permits have no update permit
    ''' type in this list.
    ''' </summary>
    Public Class frmCOO_CCPExplorer
        Inherits frmPermitExplorer

        Public Sub New()
            MyBase.New("COODCI CCP Explorer", "COODCI")
        End Sub
    End Class

    ''' <summary>Every permit and update permit of the CR number with its status.</summary>
    Public Class frmSTATUS_CCPExplorer
        Inherits frmPermitExplorer

        ''' <summary>
        ''' Passes all nine permit and update permit types the other CCP explorers cover, so this
        ''' one lists everything they do together.
        ''' </summary>
        Public Sub New()
            MyBase.New("Status CCP Explorer", "IPTPMT", "IPTUPT", "INPPMT", "INPUPT", "OUTPMT", "OUTUPT", "TNPPMT", "TNPUPT", "COODCI")
        End Sub
    End Class
End Namespace
