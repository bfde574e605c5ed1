''' <summary>
''' Declares the pnlTreeView class, which defines no members of its own.
''' </summary>
Public Class pnlTreeView

End Class
