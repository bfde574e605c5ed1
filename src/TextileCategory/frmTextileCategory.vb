Namespace Global.TextileCategory

    ''' <summary>The edit form of a Textile Category Code: adds or updates the record it is given.</summary>
    Public Class frmTextileCategory
        Inherits CalnoRix.Windows.Control.Base.frmCodeMaintenance

        Public Sub New(ByVal objRecord As TradEConnectUC.TextileCategory)
            MyBase.New("Textile Category Code", objRecord, New String() {"CategoryCode", "Country"})
        End Sub
    End Class
End Namespace
