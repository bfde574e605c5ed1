Namespace Global.ProhibitionOrderType

    ''' <summary>The edit form of a PO Type Code: adds or updates the record it is given.</summary>
    Public Class frmProhibitionOrderType
        Inherits CalnoRix.Windows.Control.Base.frmCodeMaintenance

        Public Sub New(ByVal objRecord As TradEConnectUC.ProhibitionOrderType)
            MyBase.New("PO Type Code", objRecord, New String() {"POTypeCode"})
        End Sub
    End Class
End Namespace
