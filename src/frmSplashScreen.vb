''' <summary>
''' Splash form that, when loaded, shows the shared version string prefixed with "v".
''' </summary>
Public NotInheritable Class frmSplashScreen

    Private Sub frmSplashScreen_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblVersion.Text = "v" & AppPublicVariables.pstrAppVersion
    End Sub
End Class
