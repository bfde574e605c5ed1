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
            Dim lblText As New Label With {.Dock = DockStyle.Fill, .Padding = New Padding(10), .Name = "lblText",
                .Text = Describe(strJob, strValues) & vbCrLf & NO_HUB}
            Dim btnClose As New Button With {.Text = "Close", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}
            frm.Text = strJob
            frm.ClientSize = New Size(420, 220)
            frm.StartPosition = FormStartPosition.CenterParent
            frm.Controls.Add(lblText)
            frm.Controls.Add(btnClose)
            frm.AcceptButton = btnClose
        End Sub

    End Module

End Namespace
