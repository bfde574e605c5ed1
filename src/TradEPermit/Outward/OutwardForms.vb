Namespace Global.TradEPermit.Outward

    ''' <summary>
    ''' Shows and saves the Outward declaration it is given.
    ''' </summary>
    Public Class frmOutwardDeclaration
        Inherits frmPermitDeclaration

        Public Sub New(ByVal objOutward As TradEPermit.UC.Outward)
            MyBase.New(objOutward)
        End Sub
    End Class

    Public Class frmOutwardExplorer
        Inherits frmPermitExplorer

        ''' <summary>
        ''' Lists OUTDEC declarations; the explorer below lists the OUTPMT permits issued for them.
        ''' </summary>
        Public Sub New()
            MyBase.New("OUTDEC - Outward Declarations", "OUTDEC")
        End Sub
    End Class

    Public Class frmOutwardPermitExplorer
        Inherits frmPermitExplorer

        Public Sub New()
            MyBase.New("OUTPMT - Outward Permits", "OUTPMT")
        End Sub
    End Class
End Namespace
