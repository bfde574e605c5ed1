Namespace Global.CASCProductCode

    ''' <summary>The edit form of a CASC Product Code: adds or updates the record it is given.</summary>
    Public Class frmCASCProductCode
        Inherits CalnoRix.Windows.Control.Base.frmCodeMaintenance

        Public Sub New(ByVal objRecord As TradEConnectUC.CASCProductLinkHS)
            MyBase.New("CASC Product Code", objRecord, New String() {"InhouseShortCode", "CASCProductCode"})
        End Sub
    End Class
End Namespace
