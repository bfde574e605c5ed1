Namespace Global.TradEPermit.OutwardUpdate

    Public Class frmOutwardUpdateExplorer
        Inherits frmPermitExplorer

        Public Sub New()
            MyBase.New("OUTUPD - Outward Update Declarations", "OUTUPD")
        End Sub
    End Class

    Public Class frmOutwardUpdatePermitExplorer
        Inherits frmPermitExplorer

        Public Sub New()
            MyBase.New("OUTUPT - Outward Update Permits", "OUTUPT")
        End Sub
    End Class

    ''' <summary>
    ''' Picks an OUTPMT permit to amend; the second argument names the kind of update and the third
    ''' the permit type it applies to.
    ''' </summary>
    Public Class frmOutwardUpdateReference
        Inherits frmPermitReference

        Public Sub New()
            MyBase.New("OUTUPD - Outward Permit Amendment", "Amendment", "OUTPMT")
        End Sub
    End Class
End Namespace
