' Shared layout of the TradeNet mailbox-exchange (MHX) client stand-ins below: shows what the caller handed over and
' that no hub is connected.
Namespace Global.CalnoRixCommunication

    Friend Module MHXStandIn

        Friend Const NO_HUB As String = "No TradeNet hub is connected: nothing was exchanged."

        Friend Function Describe(ByVal strJob As String, ByVal strValues(,) As String) As String
            Dim strText As String = strJob & vbCrLf
            For intRow As Integer = 0 To strValues.GetUpperBound(0)
                strText &= strValues(intRow, 0) & ": " & strValues(intRow, 1) & vbCrLf
            Next
            Console.WriteLine(strText.Replace(vbCrLf, "; ") & NO_HUB)
            Return strText
        End Function

        Friend Sub Build(ByVal frm As Form, ByVal strJob As String, ByVal strValues(,) As String)
            Dim lblText As New Label
            Dim btnClose As New Button
            lblText.Dock = DockStyle.Fill
            lblText.Padding = New Padding(10)
            lblText.Name = "lblText"
            lblText.Text = Describe(strJob, strValues) & vbCrLf & NO_HUB
            btnClose.Text = "Close"
            btnClose.Dock = DockStyle.Bottom
            btnClose.DialogResult = DialogResult.OK
            frm.Text = strJob
            frm.ClientSize = New Size(420, 220)
            frm.StartPosition = FormStartPosition.CenterParent
            frm.Controls.Add(lblText)
            frm.Controls.Add(btnClose)
            frm.AcceptButton = btnClose
        End Sub

    End Module

End Namespace
