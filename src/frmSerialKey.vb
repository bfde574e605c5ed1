' Placeholder (owned by issue 4): frmSerialKey, with only the members its callers use
Public Class frmSerialKey
    Inherits System.Windows.Forms.Form
    Public Property SerialKey As Object
End Class
