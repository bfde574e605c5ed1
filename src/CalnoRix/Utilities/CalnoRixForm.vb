Namespace Global.CalnoRix.Utilities

    ''' <summary>Window placement helpers for the program's forms.</summary>
    Public Class CalnoRixForm
        ''' <summary>
        ''' Fills the working area of the screen the form is on (the desktop less the task bar). The second
        ''' argument is not used; the callers pass Nothing.
        ''' </summary>
        Public Sub TB_FillDesktop32(ByVal frmTarget As System.Windows.Forms.Form, ByVal objReserved As Object)
            frmTarget.WindowState = FormWindowState.Normal
            frmTarget.Bounds = Screen.FromControl(frmTarget).WorkingArea
        End Sub
    End Class
End Namespace
