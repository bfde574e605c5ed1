' Shows a database-backup splash screen. On load it makes the progress bar visible and shows a
' wait message. On first display it reads the database name from the registry reader in upper
' case. On close it hides the bar and disposes the form. The path is read from the registry when
' the form is constructed.
Imports CLord.Utilities
Imports CLord.ArchiveRestore
Public NotInheritable Class frmBackupSplash
    Inherits System.Windows.Forms.Form

    Friend mobjProgressBar As New ProgressBar


    ''' <summary>
    ''' The field initializer runs during construction, so the registry is read before Load fires.
    ''' </summary>
    Private mstrDatabasePath As String = CLordRegReader.getDatabaseDirectory()
    Dim strAppType As String

    Dim mstrDatabaseName As String

    Public WriteOnly Property AppUpdateLable() As String
        Set(ByVal Value As String)
            strAppType = Value
        End Set
    End Property
    Public WriteOnly Property MainProgressBar() As ProgressBar
        Set(ByVal Value As ProgressBar)
            mobjProgressBar = Value
        End Set
    End Property

    Private Sub frmDBBScreen_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TradeEProgressBar.Visible = True
        lblStatusinfo.Text = "Database Backup is Progressing.....Please Wait.."
        ' Update forces the label to repaint at once, so the message appears even if the UI thread
        ' stays busy.
        lblStatusinfo.Update()

    End Sub
    Private Sub frmDBBScreen_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        mstrDatabaseName = UCase(CLordRegReader.getDatabaseName())
    End Sub

    Private Sub frmBackupSplash_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        TradeEProgressBar.Visible = False
        ' Disposing here releases the form's resources once it has closed, so a new instance is
        ' needed to show the splash again.
        Dispose()
    End Sub
End Class
