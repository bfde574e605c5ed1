Namespace Global.TradEConnectUC

    ''' <summary>An international port code (ttec_international_port_code), keyed by PortCode.</summary>
    Public Class InternationalPort
        Inherits BusinessBase

        Public Sub New()
            MyBase.New("ttec_international_port_code", "Port_Code")
        End Sub

        Public Property PortCode As String
        Public Property PortName As String
        Public Property POImportIndicator As Boolean
        Public Property POExportIndicator As Boolean
        Public Property POBothIndicator As Boolean
        Public Property PODescription As String
        Public Property ReleaseNumber As String
        Public Property ReleaseDate As Date
        Public Property PreviousReleaseNumber As String
        Public Property PreviousReleaseDate As Date
        Public Property ReferenceID As String
        Public Property EffectiveDate As Date
        Public Property ExpiryDate As Date

        ''' <summary>The edit form of a Port Code: adds or updates the record it is given.</summary>
        Public Class frmInternationalPort
            Inherits CalnoRix.Windows.Control.Base.frmCodeMaintenance

            Public Sub New(ByVal objRecord As InternationalPort)
                MyBase.New("Port Code", objRecord, New String() {"PortCode"})
            End Sub
        End Class
    End Class
End Namespace
