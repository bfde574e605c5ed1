Imports System.Windows.Forms

''' <summary>
''' The user in front of the dialogs a job opens: while it lives, a timer passes each open form, once it is shown, to Answer, which closes
''' a modal one. A test that must fill in a dialog first overrides Answer.
''' </summary>
Friend Class DialogAnswer
    Implements IDisposable

    Private WithEvents tmrAnswer As New Timer

    Public Sub New()
        tmrAnswer.Interval = 100
        tmrAnswer.Start()
    End Sub

    Protected Overridable Sub Answer(ByVal frmOpen As Form)
        If frmOpen.Modal Then frmOpen.Close()
    End Sub

    Private Sub tmrAnswer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrAnswer.Tick
        For Each frmOpen As Form In Application.OpenForms.Cast(Of Form).ToList()
            If frmOpen.Visible Then Answer(frmOpen)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        tmrAnswer.Dispose()
    End Sub
End Class
