' Placeholder (owned by issue 6): the CLord name of CalnoRix.Windows.Control.Base.PaneRight
Namespace Global.CLord.Windows.Control.Base

    Public Class PaneRight
        Inherits CalnoRix.Windows.Control.Base.PaneRight
    End Class
End Namespace
