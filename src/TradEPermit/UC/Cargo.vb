Namespace Global.TradEPermit.UC

    ''' <summary>The cargo part of a declaration.</summary>
    Public Class Cargo
        Inherits PermitRecord

        Public Property CargoPackingType As String
        Public Property ExhibitionTemporaryImportPeriod As Date
        Public Property ExhibitionTemporaryImportPeriodStart As Date
        Public Property ReceiptLocationCode As String
        Public Property ReceiptLocationNameAddress As String
        Public Property ReleaseLocationCode As String
        Public Property ReleaseLocationNameAddress As String
        Public Property RemovalStartDate As Date
        Public Property StorageLocationCode As String
        Public Property SupplyIndicator As Boolean
    End Class
End Namespace
