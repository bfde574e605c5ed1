Namespace Global.TradEPermit.UC
    Public Class CertificateOfOrigin
        Inherits Declaration

        ''' <summary>
        ''' Sets no job number, CR number or user ID, so Declaration's TradeNetMessage keeps its
        ''' default values.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Passes through to Declaration, which copies the three values into TradeNetMessage and
        ''' stamps DateCreated.
        ''' </summary>
        Public Sub New(ByVal strJobNumber As String, ByVal strCRNumber As String, ByVal strUserID As String)
            MyBase.New(strJobNumber, strCRNumber, strUserID)
        End Sub

        ''' <summary>The import passes "" as strReference; nothing else is known of it.</summary>
        Public Sub New(ByVal strJobNumber As String, ByVal strCRNumber As String, ByVal strUserID As String, ByVal strReference As String)
            MyBase.New(strJobNumber, strCRNumber, strUserID)
        End Sub
    End Class
End Namespace
