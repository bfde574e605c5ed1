''' <summary>About: the program's name, version and the maker's contacts.</summary>
Public Class frmAboutTradEConnect
    Inherits System.Windows.Forms.Form

    Public Sub New()
        Text = "About iTradeConnect"
        ' A fixed border with no maximize or minimize keeps the dialog at its set size.
        FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MaximizeBox = False
        MinimizeBox = False
        ClientSize = New Size(360, 170)
        Dim lblAbout As New Label
        lblAbout.Location = New Point(12, 12)
        lblAbout.Size = New Size(336, 110)
        ' Title and version come from the assembly information, and the contact lines come from
        ' the pstrAppCompany values.
        lblAbout.Text = My.Application.Info.Title & vbCrLf & "Version " & My.Application.Info.Version.ToString & vbCrLf & vbCrLf & _
            "Phone: " & pstrAppCompanyPhone & "    Fax: " & pstrAppCompanyFax & vbCrLf & _
            "Email: " & pstrAppCompanyEmail & vbCrLf & pstrAppCompanyURL
        Dim btnOK As New Button
        btnOK.Text = "OK"
        btnOK.DialogResult = Windows.Forms.DialogResult.OK
        btnOK.SetBounds(273, 132, 75, 26)
        Controls.AddRange(New Control() {lblAbout, btnOK})
        ' OK is both the Accept and the Cancel button, so Enter and Esc both close the dialog with
        ' OK.
        AcceptButton = btnOK
        CancelButton = btnOK
    End Sub
End Class
