Namespace Global.CLord.Windows.Control.Base

    ''' <summary>The CLord name of CalnoRix.Windows.Control.Base.PaneCaption.</summary>
    Public Class PaneCaption
        Inherits CalnoRix.Windows.Control.Base.PaneCaption
    End Class
End Namespace
