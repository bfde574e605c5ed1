' Shows content in WebBrowser1 in one of three ways: a stream set through HTMLFile and loaded by
' Browse, a path set through FileName and opened by Host, or an address passed to BrowseWebSite.
Option Strict Off
Option Explicit On

Imports System.IO
Public Class pnlMessage

    Public WithEvents oDoc As System.Windows.Forms.HtmlDocument
    Private mHTMLFile As FileStream
    Private mstrFileName As String
    Private mURL As String

    ''' <summary>
    ''' HTMLFile must be set first, because the stream is read by the browser and closed only when
    ''' loading completes.
    ''' </summary>
    Sub Browse()
        WebBrowser1.DocumentStream = mHTMLFile

    End Sub
    Sub Host()
        Me.WebBrowser1.Navigate(mstrFileName)
    End Sub

    Dim strURL As String = ""
    Dim strHost As String = ""
    Public Sub BrowseWebSite(ByVal strURL As String)
        ' A null, empty or "about:blank" address returns without navigating.
        If String.IsNullOrEmpty(strURL) Then Exit Sub
        If strURL.Equals("about:blank") Then
            Exit Sub
        End If
        Try
            ' A malformed string makes the Uri constructor throw, and the Catch ends the call
            ' without navigating.
            WebBrowser1.Navigate(New System.Uri(strURL))
            WebBrowser1.ScrollBarsEnabled = True

        Catch ex As Exception
            Dim msg As String = ex.Message

        End Try
    End Sub

    ''' <summary>
    ''' Runs after any load, so the stream is closed and the file name cleared even when the page
    ''' came from BrowseWebSite.
    ''' </summary>
    Private Sub webBrowser1_DocumentCompleted(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted
        If Not mHTMLFile Is Nothing Then
            mHTMLFile.Close()
        End If
        If Not mstrFileName Is Nothing Then
            mstrFileName = Nothing
        End If
    End Sub

    Public WriteOnly Property HTMLFile() As FileStream
        Set(ByVal Value As FileStream)
            mHTMLFile = Value
        End Set
    End Property

    Property URL() As String
        Get
            Return mURL
        End Get
        Set(ByVal Value As String)
            mURL = Value
        End Set
    End Property

    Public WriteOnly Property FileName() As String
        Set(ByVal Value As String)
            mstrFileName = Value
        End Set
    End Property

End Class
