''' <summary>
''' Holds an activation key string, empty by default, and copies it into TextBox1 when Bind_Controls
''' is called.
''' </summary>
Public Class tempActiviationKey
    Dim mstrActivationKey As String = ""

    Public Property ActivationKey() As String
        Get
            Return mstrActivationKey
        End Get
        Set(ByVal value As String)
            mstrActivationKey = value
        End Set
    End Property

    Public Sub Bind_Controls()
        TextBox1.Text = mstrActivationKey
    End Sub
End Class
