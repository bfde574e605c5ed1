Namespace Global.HarmoniseSystemCode

    ''' <summary>The edit form of a Harmonise System Code: adds or updates the record it is given.</summary>
    Public Class frmHarmoniseSystemCode
        Inherits CalnoRix.Windows.Control.Base.frmCodeMaintenance

        Public Sub New(ByVal objRecord As TradEConnectUC.HarmoniseSystemCode)
            MyBase.New("Harmonise System Code", objRecord, New String() {"InhouseShortCode"})
        End Sub
    End Class
End Namespace
