Namespace Global.CLord.Windows.Control.Base

    ''' <summary>The CLord name of CalnoRix.Windows.Control.Base.PaneRight.</summary>
    Public Class PaneRight
        Inherits CalnoRix.Windows.Control.Base.PaneRight
    End Class
End Namespace
